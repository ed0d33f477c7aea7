using System;

namespace Melvevan.Libraries.VelviTia.Streams;

/// <summary>
/// Encapsulates Streaming metrics information about file copy operations
/// </summary>

public class StreamMetricsArgs : EventArgs
{
    
    /// <summary>
    ///     Returns the type of the operation
    /// </summary>
    public string      Operation          { get; internal set; }
    /// <summary>
    ///     Returns current bytes read or written at the time of the report
    /// </summary>
    public Int64       CurrentBytes       { get; internal set; }
    /// <summary>
    ///     Returns overall bytes per second at the time of the report
    /// </summary>
    public Double      OverallByteRate    { get; internal set; }
    /// <summary>
    ///     Returns the current bytes per second at the time of the report
    /// </summary>
    public Double      CurrentByteRate    { get; internal set; }
    /// <summary>
    ///     Returns the total elapsed duration at the time of the report
    /// </summary>
    public TimeSpan    OverallElapsed     { get; internal set; }
    /// <summary>
    ///     Returns the Estimated Time of completion based on previous and current progressus
    /// </summary>
    public TimeSpan?   ETC                { get; internal set; }
    /// <summary>
    /// Returns the current Stream state at the time of the event raise
    /// </summary>
    public StreamStateEnum State              { get; internal set; }
    /// <summary>
    /// Completion percentage of the copyto operation
    /// </summary>
    public Double?     PercentComplete    { get; internal set; }
    /// <summary>
    /// Returns the total bytes in the given reguest
    /// </summary>
    public Int64       TotalBytes         { get; internal set; }
    /// <summary>
    /// last time internal state changed
    /// </summary>
    public DateTime    LastProgressChange { get; internal set; }

    }
