namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    /// A progress report of a long piece of work: what is being done and how much is done.
    /// </summary>
    public class GenericProgressArgs
    {
        public string Message { get; set; }
        public long? WorkCompleted { get; set; }
    }
}
