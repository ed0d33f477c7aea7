namespace Obmeno.Core.Artifacts
{
    /// <summary>
    /// What a file browser shows of a backup artifact; every BaseObmenoFile has it.
    /// </summary>
    public interface IObmenoArtifactProperties
    {
        string DisplayName { get; }
        string Extension { get; }
        string FileType { get; }
        string BackupDateString { get; }
    }
}
