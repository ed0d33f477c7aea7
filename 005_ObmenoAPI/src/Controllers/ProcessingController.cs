/*
 * Maps HTTP calls onto the shared JobProcessingManager. A POST starts a job and answers 404 for an
 * unknown id, 409 when the job already runs (an InvalidOperationException), 500 for any other
 * failure, or 200. A DELETE raises the abort flag and answers 404 when nothing runs under the id.
 */
using System;
using Microsoft.AspNetCore.Mvc;
using Obmeno.API.Services;

namespace Obmeno.API.Controllers
{
    /// <summary>
    /// Starts and stops jobs on this server, as the job runner calls it (010 Program.cs). The
    /// job's events reach the clients of /processingHub.
    /// </summary>
    [Route("api/processing")]
    [ApiKey]
    public class ProcessingController : ControllerBase
    {
        private readonly JobProcessingManager _procMan;

        public ProcessingController(JobProcessingManager procMan)
        {
            _procMan = procMan;
        }

        /// <summary>
        /// For example, POST api/processing/abc/true/false starts job abc, passing force as
        /// forceLockedJobs and resume as resumeFailedVMs.
        /// </summary>
        [HttpPost("{uniqueId}/{force}/{resume}")]
        public IActionResult Start(string uniqueId, bool force, bool resume)
        {
            try
            {
                // StartJob hands the run to another thread and returns, so the 200 below means
                // started, not finished; failures during the run never reach this response.
                if (_procMan.StartJob(uniqueId, force, resume) is null)
                    return NotFound(new { Message = $"There is no Job with Unique Id [{uniqueId}]" });
            }
            catch (InvalidOperationException ex)
            {
                return Conflict(new { Message = ex.Message });
            }
            catch (Exception ex)
            {
                return StatusCode(500, new { Message = ex.Message });
            }
            return Ok($"The Job with Unique Id [{uniqueId}] has been started");
        }

        [HttpDelete("{uniqueId}")]
        public IActionResult Stop(string uniqueId)
        {
            // Stopping only sets the processor's Aborted flag, so the 200 below does not mean the
            // job has ended yet.
            if (!_procMan.StopJob(uniqueId))
                return NotFound(new { Message = $"There is no Processor for Job with Unique Id [{uniqueId}]" });
            return Ok($"The Job with Unique Id [{uniqueId}] has been signalled to abort");
        }
    }
}
