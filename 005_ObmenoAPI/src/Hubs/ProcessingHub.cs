using Microsoft.AspNetCore.SignalR;

namespace Obmeno.API.Hubs
{
    /// <summary>
    /// The hub at /processingHub. Its clients only listen: the events of the running jobs reach
    /// them through JobProcessingManager's hub context.
    /// </summary>
    public class ProcessingHub : Hub<IProcessingHub>
    {
    }
}
