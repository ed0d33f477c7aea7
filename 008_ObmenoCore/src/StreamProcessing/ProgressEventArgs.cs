using System;

namespace Obmeno.Core.StreamProcessing
{
    /// <summary>
    /// Argument of progress events
    /// </summary>
    public class ProgressEventArgs : EventArgs
    {
        /// <summary>
        /// Event type of progress event
        /// </summary>
        public enum ProgressEventTypeEnum
        {
            Unknown,
            Started,
            Progress,
            Finished
        }

        /// <summary>
        /// Null means the total is unknown; TotalBytesToProcess then extrapolates it from
        /// BytesProcessed and Progress.
        /// </summary>
        private readonly long? _expectedTotalBytes;
        /// <summary>EventType of progress event</summary>
        public ProgressEventTypeEnum EventType { get; internal set; } = ProgressEventTypeEnum.Unknown;

        private long _bytesProcessed;

        /// <summary>Initialize arguments with known total bytes (or not if null)</summary>
        public ProgressEventArgs(long? totalBytesToRead)
        {
            _bytesProcessed = 0;
            _expectedTotalBytes = totalBytesToRead;
            // Counts from construction so that an operation that never changes its byte count can
            // be spotted.
            LastBytesChange = DateTime.Now;
        }


        /// <summary>Is started?</summary>
        public bool HasStarted => StartingTime != null;

        /// <summary>Is finished?</summary>
        public bool HasFinished => FinishingTime != null;

        /// <summary>Starting date and time</summary>
        public DateTime? StartingTime { get; internal set; }

        /// <summary>Finishing date and time</summary>
        public DateTime? FinishingTime { get; internal set; }

        /// <summary>Duration between starting and now</summary>
        public TimeSpan Duration
        {
            get
            {
                // Frozen once finished, so reading it later does not keep growing.
                if( !HasStarted ) return TimeSpan.Zero;
                if( HasFinished ) return FinishingTime.Value - StartingTime.Value;
                
                return DateTime.Now - StartingTime.Value;
            }
        }

        /// <summary>Estimated duration of whole operation</summary>
        public TimeSpan EstimatedDuration
        {
            get
            {
                if( !HasStarted ) return TimeSpan.Zero;
                if( HasFinished ) return TimeSpan.Zero;
                
                // Elapsed time divided by progress, e.g. 30 s at 0.25 gives 120 s; zero progress
                // gives zero rather than dividing by zero.
                var estimatedDurationInSeconds = Progress == 0 ? 0 : Duration.TotalSeconds / Progress;
                var estimatedDuration = TimeSpan.FromSeconds( estimatedDurationInSeconds );
                return estimatedDuration;
            }
        }

        /// <summary>Estimated finishing date and time of whole operation</summary>
        public DateTime EstimatedFinishingTime
        {
            get
            {
                // MaxValue means not started.
                if( !HasStarted ) return DateTime.MaxValue;
                if( HasFinished ) return FinishingTime.Value;
                return StartingTime.Value + EstimatedDuration;
            }
        }

        /// <summary>Estimated remaining duration</summary>
        public TimeSpan EstimatedRemaining
        {
            // Zero estimate means not started, finished or no progress yet; otherwise 120 s
            // estimated minus 30 s elapsed leaves 90 s.
            get => EstimatedDuration.Equals( TimeSpan.Zero ) ? TimeSpan.Zero : EstimatedDuration - Duration;
        }

        /// <summary>Bytes read/written yet</summary>
        public long BytesProcessed
        {
            get => _bytesProcessed;
            set
            {
                // The timestamp moves only on a real change, so repeating the same value shows a
                // stall.
                if( value != _bytesProcessed ) LastBytesChange = DateTime.Now;
                _bytesProcessed = value;
            }
        }

        /// <summary>Datetime of last change</summary>
        public DateTime LastBytesChange { get; private set; }

        /// <summary>Total bytes to process (read/write)</summary>
        public long TotalBytesToProcess
            => _expectedTotalBytes != null
                ? _expectedTotalBytes.Value
                : Progress == 0
                    ? 0
                    : _expectedTotalBytes ?? (long) ( BytesProcessed / Progress );

        /// <summary>Speed of processing per second for estimated whole process</summary>
        public double AverageBytesPerSecond
            => Duration.TotalSeconds == 0 ? 0 : BytesProcessed / Duration.TotalSeconds;

        /// <summary>Speed of processing per second for estimated last processing</summary>
        public double CurrentBytesPerSecond { get; set; }

        /// <summary>Percentage of progress between [0, 1]</summary>
        public double Progress { get; internal set; }
    }
}
