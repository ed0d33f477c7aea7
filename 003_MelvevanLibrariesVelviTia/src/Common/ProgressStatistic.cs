using System;
using System.IO;
using System.Threading;

namespace Melvevan.Libraries.VelviTia.Common
{
    /// <summary>
    /// Reports how far a transfer is: the bytes read and written so far (running totals) and the
    /// total length when it is known.
    /// </summary>
    public delegate void ProgressChange(long bytesRead, long bytesWritten, long? totalLength);

    public class ProgressEventArgs : EventArgs
    {
        public ProgressEventArgs(ProgressStatistic progressStatistic)
        {
            ProgressStatistic = progressStatistic;
        }

        public ProgressStatistic ProgressStatistic { get; }
    }

    /// <summary>
    /// Statistics of one transfer: bytes done, rates, duration and estimated duration. The first
    /// ProgressChange starts it (Started), each one raises ProgressChanged, Finish ends it (Finished).
    /// </summary>
    public class ProgressStatistic
    {
        public delegate long? StreamLengthGetter_Delegate(ProgressStatistic statistic);

        public enum EstimatingMethod
        {
            CurrentBytesPerSecond,
            AverageBytesPerSecond
        }

        private readonly StreamLengthGetter_Delegate _lengthGetter;
        private DateTime _lastChangeTime;
        private long _lastChangeBytes;

        public event EventHandler<ProgressEventArgs> Started;
        public event EventHandler<ProgressEventArgs> ProgressChanged;
        public event EventHandler<ProgressEventArgs> Finished;

        /// <summary>
        /// lengthGetter, when given, is asked for the total length at each change that brings none.
        /// </summary>
        public ProgressStatistic(StreamLengthGetter_Delegate lengthGetter)
        {
            _lengthGetter = lengthGetter;
        }

        public EstimatingMethod UsedEstimatingMethod { get; set; } = EstimatingMethod.CurrentBytesPerSecond;

        public long? TotalBytesToTranfer { get; set; }

        public long BytesRead { get; private set; }

        public long BytesWritten { get; private set; }

        public DateTime? StartingTime { get; private set; }

        public DateTime? FinishingTime { get; private set; }

        public TimeSpan Duration => StartingTime.HasValue ? (FinishingTime ?? DateTime.Now) - StartingTime.Value : TimeSpan.Zero;

        public double AverageBytesPerSecond => Duration.TotalSeconds > 0 ? BytesWritten / Duration.TotalSeconds : 0;

        /// <summary>The rate between the last two changes.</summary>
        public double CurrentBytesPerSecond { get; private set; }

        /// <summary>From 0 to 1; null while the total is unknown.</summary>
        public double? Progress => TotalBytesToTranfer > 0 ? Math.Min(1.0, (double)BytesWritten / TotalBytesToTranfer.Value) : (double?)null;

        /// <summary>
        /// The expected whole duration, from the bytes left at the chosen rate; while that cannot be
        /// told (no total or no rate yet) it is the duration so far.
        /// </summary>
        public TimeSpan EstimatedDuration
        {
            get
            {
                var rate = UsedEstimatingMethod == EstimatingMethod.AverageBytesPerSecond ? AverageBytesPerSecond : CurrentBytesPerSecond;
                if (FinishingTime.HasValue || !TotalBytesToTranfer.HasValue || rate <= 0)
                    return Duration;
                var left = Math.Max(0, TotalBytesToTranfer.Value - BytesWritten);
                return Duration + TimeSpan.FromSeconds(left / rate);
            }
        }

        public void ProgressChange(long bytesRead, long bytesWritten, long? totalLength)
        {
            var now = DateTime.Now;
            if (!StartingTime.HasValue)
            {
                StartingTime = _lastChangeTime = now;
                Started?.Invoke(this, new ProgressEventArgs(this));
            }

            if (totalLength.HasValue)
                TotalBytesToTranfer = totalLength;
            else if (_lengthGetter != null)
                TotalBytesToTranfer = _lengthGetter(this) ?? TotalBytesToTranfer;

            BytesRead = bytesRead;
            BytesWritten = bytesWritten;

            var seconds = (now - _lastChangeTime).TotalSeconds;
            if (seconds > 0)
            {
                CurrentBytesPerSecond = (bytesWritten - _lastChangeBytes) / seconds;
                _lastChangeTime = now;
                _lastChangeBytes = bytesWritten;
            }

            ProgressChanged?.Invoke(this, new ProgressEventArgs(this));
        }

        public void Finish()
        {
            if (FinishingTime.HasValue)
                return;
            if (!StartingTime.HasValue)
                ProgressChange(BytesRead, BytesWritten, null);
            FinishingTime = DateTime.Now;
            Finished?.Invoke(this, new ProgressEventArgs(this));
        }
    }

    /// <summary>
    /// How StreamHelper.CopyFrom reports: the callback, at most once per interval (and at the
    /// start and the end). Setting StopEvent stops the copy.
    /// </summary>
    public class CopyFromArguments
    {
        public CopyFromArguments(ProgressChange progressChangeCallback, TimeSpan progressChangeCallbackInterval)
        {
            ProgressChangeCallback = progressChangeCallback;
            ProgressChangeCallbackInterval = progressChangeCallbackInterval;
        }

        public ProgressChange ProgressChangeCallback { get; }

        public TimeSpan ProgressChangeCallbackInterval { get; }

        public WaitHandle StopEvent { get; set; }
    }

    public static class StreamHelper
    {
        private const int BUFFER_SIZE = 81920;

        /// <summary>
        /// Copies source to destination until the source ends or StopEvent is set; returns the bytes copied.
        /// </summary>
        public static long CopyFrom(Stream destination, Stream source, CopyFromArguments arguments)
        {
            var buffer = new byte[BUFFER_SIZE];
            long? length = source.CanSeek ? source.Length - source.Position : (long?)null;
            long total = 0;
            var lastReport = DateTime.Now;
            arguments.ProgressChangeCallback?.Invoke(0, 0, length);

            int read;
            while ((arguments.StopEvent == null || !arguments.StopEvent.WaitOne(0)) && (read = source.Read(buffer, 0, buffer.Length)) > 0)
            {
                destination.Write(buffer, 0, read);
                total += read;
                if (DateTime.Now - lastReport >= arguments.ProgressChangeCallbackInterval)
                {
                    lastReport = DateTime.Now;
                    arguments.ProgressChangeCallback?.Invoke(total, total, length);
                }
            }

            arguments.ProgressChangeCallback?.Invoke(total, total, length);
            return total;
        }
    }
}
