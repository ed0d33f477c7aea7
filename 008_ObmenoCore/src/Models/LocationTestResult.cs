/*
 * Gathers location checks, derives overall success, merges other results in and renders one
 * tab-separated line per check.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Obmeno.Core.Models
{
    public class LocationTestResult
    {
        /// <summary>
        /// Overall success of all the tests
        /// </summary>
        public bool Success
        {
            get
            {
                // A null Status counts as passed, and an empty list yields true.
                return Tests.All(x => x.Status ?? true);
            }
        }

        public List<LocationTest> Tests { get; set; } = new List<LocationTest>();

        public void Merge(LocationTestResult serviceResult)
        {
            // Adds the other result's test objects themselves, so both results share them;
            // duplicates are kept.
            Tests.AddRange(serviceResult.Tests);
        }

        public override string ToString()
        {
            StringBuilder builder = new StringBuilder();
            foreach( LocationTest test in this.Tests )
            {
                // A null Status prints as an empty first column.
                builder.AppendLine( string.Format("{0}\t{1}\t\t{2}", test.Status, test.TestName, test.Message));
            }
            return builder.ToString();
        }
    }
}
