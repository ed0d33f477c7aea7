/*
 * Serves one read-only JSON endpoint that asks the injected job processing manager for the
 * processor tied to a job's unique id and returns that processor's per-VM statuses, or a 404 with
 * a message naming the id when the manager returns no processor.
 */
using Microsoft.AspNetCore.Http;
using Microsoft.AspNetCore.Mvc;
using Microsoft.Extensions.Logging;
using System.Collections.Generic;
using System.Linq;
using Obmeno.Core.JobProcessors;
using Obmeno.Core.VMProcessors;

namespace Obmeno.API.Controllers
{
    [ApiController]
    [Route("api/vmprocessing")]
    [Produces("application/json")]
    public class VMProcessingController : ControllerBase
    {
        private readonly Services.JobProcessingManager _procMan;

        public VMProcessingController(Services.JobProcessingManager procMan)
        {
            _procMan = procMan;
        }

        /// <summary>
        /// Gets the VM statuses for the Job with the given Unique Identifier.
        /// </summary>
        [HttpGet("{uniqueId}")]
        [ProducesResponseType(200)]
        [ProducesResponseType(404)]
        public ActionResult<List<VMStatus>> Get(string uniqueId)
        {
            var proc = _procMan.GetProcessorForJob(uniqueId);
            // A null processor is the only case that leads to 404; any processor that is found
            // yields 200, even if it has no VM statuses, which gives an empty list.
            if (proc == null)
                return NotFound(new { Message = $"There is no Processor for Job with Unique Id [{uniqueId}]" });
            // ToList copies the status sequence into a new list at request time.
            return Ok(proc.Status.VMStatuses.ToList());
        }
    }
}
