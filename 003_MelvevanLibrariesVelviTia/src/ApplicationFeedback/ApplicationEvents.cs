/*
 * Relays feedback messages and progress updates from worker code to subscribed handlers through
 * two events. Senders call Feedback, one of its level-specific wrappers, or the Start, Update and
 * Complete progress methods, and each of these goes through a single raise point per event.
 * Progress calls pass an abort flag by reference, so a handler can set Abort on the args and the
 * sender reads that decision back once the event returns. Handlers are attached either in a
 * constructor or later through AddCustomHandler.
 */
namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    ///     Event for feedback when application comes accross.
    /// </summary>
    public sealed class ApplicationEvents
    {
        #region Methods

        /// <summary>
        /// Signature for feedback subscribers; they receive the args that Feedback builds.
        /// </summary>
        public delegate void FeedbackEventEventHandler(FeedbackEventArgs e);

        public delegate void ProgressEventEventHandler(ProgressEventArgs e);
        #endregion

        #region Constructors

        /// <summary>
        /// Passing null for either handler leaves that event unchanged, because combining a
        /// delegate with null adds nothing.
        /// </summary>
        public ApplicationEvents(FeedbackEventEventHandler feedbackHandler, ProgressEventEventHandler progressHandler)
        {
            FeedbackEvent += feedbackHandler;
            ProgressEvent += progressHandler;
        }

        public ApplicationEvents(ProgressEventEventHandler progressHandler)
        {
            ProgressEvent += progressHandler;
        }

        public ApplicationEvents(FeedbackEventEventHandler feedbackHandler)
        {
            FeedbackEvent += feedbackHandler;
        }

        /// <summary>
        ///     Adds custom handlers for when an event occurs.
        /// </summary>
        public void AddCustomHandler(FeedbackEventEventHandler feedbackHandler, ProgressEventEventHandler progressHandler)
        {
            // Handlers accumulate: adding the same delegate twice subscribes it twice, so each
            // raise calls it twice.
            FeedbackEvent += feedbackHandler;
            ProgressEvent += progressHandler;
        }

        /// <summary>
        ///     Adds custom handlers for when an event occurs.
        /// </summary>
        public void AddCustomHandler(ProgressEventEventHandler progressHandler)
        {
            ProgressEvent += progressHandler;
        }

        public void AddCustomHandler(FeedbackEventEventHandler feedbackHandler)
        {
            FeedbackEvent += feedbackHandler;
        }

        #endregion

        public event FeedbackEventEventHandler FeedbackEvent;

        /// <summary>
        /// sGroup defaults to an empty string and is passed unchanged into the args.
        /// </summary>
        public void Feedback(MessageLevel eLevel, string sMessage, string sGroup = "")
        {
            Feedback(new FeedbackEventArgs(eLevel, sMessage, sGroup));
        }

        public void Feedback(FeedbackEventArgs e)
        {
            // With no subscribers the null-conditional invoke does nothing, so the message is
            // silently dropped.
            FeedbackEvent?.Invoke(e);
        }

        public void FatalFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Fatal, sMessage, sGroup);
        }

        public void ErrorFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Error, sMessage, sGroup);
        }

        public void WarningFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Warning, sMessage, sGroup);
        }

        public void InfoFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Info, sMessage, sGroup);
        }

        public void TipFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Tip, sMessage, sGroup);
        }

        public void StatusFeedback(string sMessage, string sGroup = "")
        {
            Feedback(MessageLevel.Status, sMessage, sGroup);
        }

        public event ProgressEventEventHandler ProgressEvent;

        #region Start
        /// <summary>
        /// A start carries value 0 and success false. The abort result lands in a local that is
        /// then discarded, so a handler cannot cancel at start.
        /// </summary>
        public void StartProgress(string sMessage = "")
        {
            bool local = false;
            Progress(ProgressType.Start, TaskLevel.Main, sMessage, 0, false, null, ref local);
        }

        public void StartProgress(TaskLevel levelType, string sMessage = "")
        {
            bool local = false;
            Progress(ProgressType.Start, levelType, sMessage, 0, false, null, ref local);
        }
        #endregion

        #region Progress
        /// <summary>
        /// Overloads that take a message pass success true. Those without a message pass a null
        /// message and success false. The value may be null, so UpdateProgress(ref bAbort) sends
        /// neither a message nor a value.
        /// </summary>
        public void UpdateProgress(string sMessage, double? value, ref bool bAbort)
        {
            Progress(ProgressType.Progress, TaskLevel.Main, sMessage, value, true, null, ref bAbort);
        }

        public void UpdateProgress(TaskLevel levelType, string sMessage, double? value, ref bool bAbort)
        {
            Progress(ProgressType.Progress, levelType, sMessage, value, true, null, ref bAbort);
        }

        public void UpdateProgress(double? value, ref bool bAbort)
        {
            Progress(ProgressType.Progress, TaskLevel.Main, null, value, false, null, ref bAbort);
        }

        public void UpdateProgress(TaskLevel levelType, double? value, ref bool bAbort)
        {
            Progress(ProgressType.Progress, levelType, null, value, false, null, ref bAbort);
        }

        public void UpdateProgress(ref bool bAbort)
        {
            Progress(ProgressType.Progress, TaskLevel.Main, null, null, false, null, ref bAbort);
        }

        public void UpdateProgress(TaskLevel levelType, ref bool bAbort)
        {
            Progress(ProgressType.Progress, levelType, null, null, false, null, ref bAbort);
        }
        #endregion

        #region Complete
        /// <summary>
        /// Completion always reports value 100, while success and userData come from the caller. As
        /// with start, the abort result is discarded.
        /// </summary>
        public void CompleteProgress(string message = "Complete", bool success = true, object userData = null)
        {
            bool local = false;
            Progress(ProgressType.Complete, TaskLevel.Main, message, 100, success, userData, ref local);
        }

        public void CompleteProgress(TaskLevel levelType, string message = "Complete", bool success = true, object userData = null)
        {
            bool local = false;
            Progress(ProgressType.Complete, levelType, message, 100, success, userData, ref local);
        }

        #endregion

        /// <summary>
        /// Single raise point for all progress calls: it builds the args, notifies every
        /// subscriber, then reports Abort back to the caller.
        /// </summary>
        private void Progress(ProgressType eType, TaskLevel levelType, string sMessage, double? value, bool bSuccess, object userData, ref bool abort)
        {
            ProgressEventArgs e = new ProgressEventArgs(eType, levelType, sMessage, value, bSuccess, userData);
            ProgressEvent?.Invoke(e);
            
            // The caller's previous flag is always overwritten, even when nobody subscribes; in
            // that case it takes whatever Abort the args were constructed with.
            abort = e.Abort;
        }
    }
}
