using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.SignalR;
using Microsoft.Extensions.DependencyInjection;
using Newtonsoft.Json.Serialization;
using Obmeno.API.Hubs;

namespace Obmeno.API.Services
{
    /// <summary>
    /// The ASP.NET Core app of the API server, which 006's HostService runs on Kestrel: the
    /// controllers under api/ and the hub at /processingHub, sharing the one JobProcessingManager.
    /// </summary>
    public class Startup
    {
        public void ConfigureServices(IServiceCollection services)
        {
            services.AddSingleton(JobProcessingManager.Instance);
            // Property names stay as the classes have them: the clients read "Message" from an
            // error body (RESTHelpers.HandleResponse).
            services.AddMvcCore().AddJsonFormatters(o => o.ContractResolver = new DefaultContractResolver());
            services.AddSignalR();
        }

        public void Configure(IApplicationBuilder app)
        {
            JobProcessingManager.Instance.HubContext = app.ApplicationServices.GetRequiredService<IHubContext<ProcessingHub, IProcessingHub>>();
            app.UseSignalR(routes => routes.MapHub<ProcessingHub>("/processingHub"));
            app.UseMvc();
        }
    }
}
