/*
 * Collects individual path test results, reporting overall success and a tab-separated line per
 * test.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Obmeno.Core.Models.MultiFSBrowser
{
    public class PathTestResult
    {
        public List<TestResult> Tests { get; set; } = new List<TestResult>();

        public bool Success
        {
            // A test whose Status is null counts as passed, and an empty list gives true.
            get { return Tests.All(x => x.Status ?? true); }
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();

            foreach (var oTest in Tests)
            {
                sb.AppendLine($"{oTest.Status}\t{oTest.TestName}\t\t{oTest.Message}");
            }

            return sb.ToString();
        }
    }
}
