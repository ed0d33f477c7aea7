namespace Obmeno.Core.Models.MultiFSBrowser
{
    /// <summary>
    ///     This class returns an individual test result.
    /// </summary>
    public class TestResult
    {
        /// <summary>
        ///     Create a new TestResult
        /// </summary>
        /// <param name="testName">The name of the test being performed.</param>
        public TestResult(string testName)
        {
            // Status starts null, meaning not run; PathTestResult counts null as passing.
            TestName = testName;
            Message = "N/A";
            Status = null;
        }

        /// <summary>
        ///     The name of the test that was performed.
        /// </summary>
        public string TestName { get; set; }

        /// <summary>
        ///     The message returned when the test was completed.
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        ///     The status of the test
        /// </summary>
        public bool? Status { get; set; }

        /// <summary>
        /// Status and message are set together so a result never carries a stale message.
        /// </summary>
        public void SetResult(bool? status, string message)
        {
            Message = message;
            Status = status;
        }
    }
}
