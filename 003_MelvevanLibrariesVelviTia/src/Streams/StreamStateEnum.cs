namespace Melvevan.Libraries.VelviTia.Streams;

/// <summary>
/// The stage of a stream copy that a progress report belongs to.
/// </summary>
public enum StreamStateEnum
{
    Start,
    Progress,
    Complete
}
