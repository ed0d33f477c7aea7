using System;

namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    /// Class to enable some events on the built in UnhandledExceptionEvent of the AppDomain.  This should help
    /// ensure that we don't miss any Exceptions that occur within our systems.......
    /// </summary>
    public class ErrorHandlerEventArgs : EventArgs
    {
        public Exception E { get; set; }
        public string ExceptionMessageText { get; set; }
        public string ExtraInformation { get; set; }
        public bool SilentMode { get; set; } 
        public bool VisualErrors { get; set; }
        public bool Friendly { get; set; }
        public string Message { get; internal set; }
        public string LogFile { get; internal set; }
    }
}
