/*
 * Computes transfer metrics and passes them to ProgressReporter: overall and recent byte rates,
 * percent complete, estimated time left, and when bytes last moved. Derived classes call
 * InternalProgress with a state value. A Start call resets the timers, and Progress calls arriving
 * within ReportingInterval seconds of the last report are dropped, except at position 0 or at the
 * total. The private fields carry state between calls, so sharing an instance across transfers
 * mixes their figures.
 */
using System;
using System.Diagnostics;

namespace Melvevan.Libraries.VelviTia.Streams;

public abstract class StreamMetricsCalculator
{
	private double _previousSeconds;
	private double _previousPosition;
	private Stopwatch _overallElapsed;
	private Stopwatch _elapsed;
	private DateTime _lastByteChange;

	public Func<double?> ExternalPercentageCalc { get; set; }

	/// <summary>
	/// Allow bypass
	/// </summary>
	public bool Bypass { get; set; }

	public ProgressReporterDelegate ProgressReporter { get; set; }
	public delegate void ProgressReporterDelegate(StreamMetricsArgs args);

	protected void InternalProgress(string operation, long currentPosition, long total, StreamStateEnum complete)
	{
		if (Bypass)
			return;

		if (complete == StreamStateEnum.Start)
		{
			_overallElapsed = Stopwatch.StartNew();
			_previousSeconds = 0;
			_previousPosition = 0;
			_elapsed = null;
			_lastByteChange = DateTime.Now;
		}

		if (_overallElapsed == null)
			_overallElapsed = Stopwatch.StartNew();

		// Seconds since the last report that was sent, used by the throttle below.
		var seconds = _overallElapsed.Elapsed.TotalSeconds - _previousSeconds;

		// don't overload receivers with progress changes if we can't put them into chunks of reporting interval
		if (complete == StreamStateEnum.Progress && currentPosition != 0 && currentPosition != total && seconds < this.ReportingInterval)
			return;

		var posChange = currentPosition - _previousPosition;
		if (posChange > 0)
			_lastByteChange = DateTime.Now;

		// Average rate since start; for example, 50,000 bytes after 10 s gives 5,000 bytes per
		// second.
		var currentByteRate = ((double)currentPosition) / _overallElapsed.Elapsed.TotalSeconds;
		var cbi = 0d;

		// Rate since the previous report; it stays 0 on the first report after a reset.
		if (_elapsed != null)
			cbi = posChange / _elapsed.Elapsed.TotalSeconds;

		double? percentComplete = null;
		if (total > 0)
		{
			percentComplete = ((double)currentPosition / (double)total) * 100d;
		}
		else
		{
			// Without a known total, the percentage comes from ExternalPercentageCalc, or stays
			// null if none is set.
			percentComplete = ExternalPercentageCalc?.Invoke();
		}

		var etc = ((TimeSpan?)null);
		if (percentComplete.GetValueOrDefault() > 0)
		{
			// Projects the total time from elapsed time and the fraction done; for example, 20 s
			// at 25% projects 80 s, leaving 60 s.
			var ettc = TimeSpan.FromSeconds(_overallElapsed.Elapsed.TotalSeconds / (percentComplete.Value / 100));
			etc = ettc.Subtract(_overallElapsed.Elapsed);
		}

		var args = new StreamMetricsArgs
		{
			Operation = operation,
			CurrentBytes = currentPosition,
			TotalBytes = total,
			OverallByteRate = currentByteRate,
			CurrentByteRate = cbi,
			OverallElapsed = _overallElapsed.Elapsed,
			PercentComplete = percentComplete,
			ETC = etc,
			State = complete,
			LastProgressChange = _lastByteChange
		};

		ProgressReporter?.Invoke(args);

		// Updated only after a report is sent, so throttled calls do not move the baseline.
		_previousSeconds = _overallElapsed.Elapsed.TotalSeconds;
		_elapsed = Stopwatch.StartNew();
		_previousPosition = currentPosition;
	}

	/// <summary>
	/// Measured in seconds.
	/// </summary>
	public double ReportingInterval { get; set; } = 5;
}
