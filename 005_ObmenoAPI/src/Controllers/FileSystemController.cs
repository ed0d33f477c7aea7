using System;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Mvc;
using Obmeno.API.Services;
using Obmeno.Core.Models.MultiFSBrowser;
using Obmeno.Core.MultiFSBrowser;

namespace Obmeno.API.Controllers
{
    /// <summary>
    /// Browses and tests paths as this server sees them (local, or a share mounted on a pool
    /// host over SSH), as the desktop program's file browser and location settings call it.
    /// </summary>
    [Route("api/fs")]
    [ApiKey]
    public class FileSystemController : ControllerBase
    {
        [HttpPost]
        public async Task<IActionResult> Browse([FromBody] BrowseCredentials creds)
        {
            try
            {
                return Ok(await Browser.BrowseAsync(creds));
            }
            catch (Exception ex)
            {
                return BadRequest(new { Message = ex.Message });
            }
        }

        [HttpPost("testpath")]
        public async Task<IActionResult> TestPath([FromBody] BrowseCredentials creds)
        {
            return Ok(await Browser.TestPathAsync(creds));
        }
    }
}
