/*
 * Checks Like: * matches any run, each ? exactly one character (ten of them refuse an eight-digit
 * tail), # stands for itself and case counts.
 */
using Melvevan.Libraries.VelviTia.Extensions;
using Xunit;

namespace Libs.Tests
{
    public class LibraryTests
    {
        [Fact]
        public void WildcardsMatchWholeNamesAndOtherCharactersStandForThemselves()
        {
            Assert.True("obmeno-master~job~vm~2401011200".Like("obmeno-master~*~??????????"));
            Assert.False("obmeno-master~job~vm~24010112".Like("obmeno-master~*~??????????"));
            Assert.True("migrated#web01#2024".Like("migrated#web01#*"));
            Assert.False("migrated1web01#2024".Like("migrated#web01#*"));
            Assert.False("Web01".Like("web*"));
        }
    }
}
