/*
 * One named check's outcome, pending (null Status, message N/A) until SetResult records pass or
 * fail.
 */
namespace Obmeno.Core.Models
{
    public class LocationTest
    {
        public LocationTest(string testName)
        {
            TestName = testName;
            Message = "N/A";
            // Null means not yet run; LocationTestResult.Success counts it as passing.
            Status = null;
        }

        public string TestName { get; set; }

        public string Message { get; set; }

        public bool? Status { get; set; }

        internal void SetResult(bool status, string message)
        {
            Message = message;
            Status = status;
        }
    }
}
