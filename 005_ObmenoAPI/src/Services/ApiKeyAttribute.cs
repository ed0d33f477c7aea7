using Microsoft.AspNetCore.Mvc;
using Microsoft.AspNetCore.Mvc.Filters;

namespace Obmeno.API.Services
{
    /// <summary>
    /// Refuses (401, with the message) a request whose API_KEY header is not the key that the
    /// clients send (RESTHelpers takes it from CommonLicensing.Lib.Settings.API_KEY).
    /// </summary>
    public class ApiKeyAttribute : ActionFilterAttribute
    {
        public override void OnActionExecuting(ActionExecutingContext context)
        {
            if (context.HttpContext.Request.Headers["API_KEY"] != CommonLicensing.Lib.Settings.API_KEY)
                context.Result = new ObjectResult(new { Message = "The API_KEY header is missing or not valid" }) { StatusCode = 401 };
        }
    }
}
