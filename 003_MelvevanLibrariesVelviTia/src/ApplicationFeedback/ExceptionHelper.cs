using System;

namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    /// Handles an error the program caught: logs it, then hands it to CustomErrorHandler (the program
    /// shows it). With allowContinue false the program ends after that.
    /// </summary>
    public static class ExceptionHelper
    {
        public static event EventHandler<ErrorHandlerEventArgs> CustomErrorHandler;

        public static void HandleError(Exception e, string extraInformation = null, bool allowContinue = true)
        {
            Logging.LogError(string.IsNullOrEmpty(extraInformation) ? "Error" : extraInformation, e);

            var args = new ErrorHandlerEventArgs
            {
                E = e,
                ExceptionMessageText = e?.ToString(),
                ExtraInformation = extraInformation,
                Message = e?.Message,
                LogFile = Logging.LogFile,
                VisualErrors = true
            };
            CustomErrorHandler?.Invoke(null, args);

            if (!allowContinue)
                Environment.Exit(1);
        }
    }
}
