using System;

namespace Melvevan.Libraries.VelviTia.Streams;

/// <summary>
/// Progress reporter for copy operations
/// </summary>
public class CopyToProgress : StreamMetricsCalculator, IProgress<(long, long, StreamStateEnum)>
{
    /// <summary>
    /// Label copied into every report so listeners can tell operations apart.
    /// </summary>
    private readonly string _operation;
    /// <summary>
    /// Implements <c>IProgress{T}</c>
    /// Encapsulates Read and Write operation tracking
    /// </summary>
    public CopyToProgress(string operation) : base()
    {
        _operation = operation;
    }

    public void Report((long, long, StreamStateEnum) args)
    {
        // Item1 and Item2 are passed positionally to the base calculator, so tuple order must
        // match what InternalProgress expects.
        InternalProgress(_operation, args.Item1, args.Item2, args.Item3);
    }
}
