namespace Melvevan.Libraries.VelviTia.ApplicationFeedback
{
    /// <summary>
    /// Base class used to create objects for the ApplicationEvents....
    /// </summary>
    public abstract class ApplicationEventEnabler
    {
        protected ApplicationEvents _eventHandler;

        public ApplicationEventEnabler(ApplicationEvents oEventHandler)
        {
            this._eventHandler = oEventHandler;
        }
    }
}
