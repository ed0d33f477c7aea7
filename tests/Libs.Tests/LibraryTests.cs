using System;
using System.IO;
using System.Linq;
using System.Threading;
using Melvevan.Libraries.VelviTia.ApplicationFeedback;
using Melvevan.Libraries.VelviTia.Common;
using Melvevan.Libraries.VelviTia.Encryption;
using Melvevan.Libraries.VelviTia.Extensions;
using Melvevan.Libraries.VelviTia.Files;
using Microsoft.Extensions.Logging;
using Newtonsoft.Json;
using Xunit;

namespace Libs.Tests
{
    public class LibraryTests
    {
        static LibraryTests() => TestFolder.Use();

        class Server
        {
            public string UserName { get; set; }

            [JsonConverter(typeof(EncryptingJsonConverter), "{SAVED-SERVER-KEY}")]
            public string Password { get; set; }
        }

        [Fact]
        public void ASavedPasswordIsStoredEncryptedAndReadBack()
        {
            string json = JsonConvert.SerializeObject(new Server { UserName = "root", Password = "s3cret pw" });

            Assert.DoesNotContain("s3cret", json);
            Assert.Equal("s3cret pw", JsonConvert.DeserializeObject<Server>(json).Password);
            // A password saved before encryption came in is read as it stands.
            Assert.Equal("plain", JsonConvert.DeserializeObject<Server>("{\"Password\":\"plain\"}").Password);
        }

        [Fact]
        public void WildcardsMatchWholeNamesAndOtherCharactersStandForThemselves()
        {
            Assert.True("obmeno-master~job~vm~2401011200".Like("obmeno-master~*~??????????"));
            Assert.False("obmeno-master~job~vm~24010112".Like("obmeno-master~*~??????????"));
            Assert.True("migrated#web01#2024".Like("migrated#web01#*"));
            Assert.False("migrated1web01#2024".Like("migrated#web01#*"));
            Assert.False("Web01".Like("web*"));
        }

        [Fact]
        public void DurationsSizesAndFileNamesReadAsShown()
        {
            var ts = new TimeSpan(0, 1, 2, 3);
            Assert.Equal("01:02:03", ts.AsTimeString());
            Assert.Equal("01h 02m 03s ", ts.AsTimeString(true, true));
            Assert.Equal("N/A", ((TimeSpan?)null).AsTimeString());
            Assert.Equal("1.50 KB", 1536L.AsByteString());
            Assert.Equal("vm_a_b", "vm/a\0b".CleanFileName());
        }

        [Fact]
        public void TheLogIsWrittenToItsFileAndToTheExtraLogger()
        {
            string seen = null;
            Logging.ExtraLoggerMethod = (level, message) => { if (level == LogLevel.Warning) seen = message; };
            string line = "log line " + Guid.NewGuid();

            Logging.LogWarn(line);

            Assert.Equal(line, seen);
            Assert.Contains(File.ReadAllLines(Logging.LogFile), l => l.Contains("WARNING") && l.EndsWith(line));
        }

        [Fact]
        public void ACopyReportsItsProgressAndStopsWhenAsked()
        {
            var data = Enumerable.Range(0, 300000).Select(i => (byte)i).ToArray();
            var stats = new ProgressStatistic(null) { UsedEstimatingMethod = ProgressStatistic.EstimatingMethod.AverageBytesPerSecond };
            int started = 0, finished = 0;
            stats.Started += (s, e) => started++;
            stats.Finished += (s, e) => finished++;
            var dest = new MemoryStream();

            StreamHelper.CopyFrom(dest, new MemoryStream(data), new CopyFromArguments(stats.ProgressChange, TimeSpan.Zero));
            stats.Finish();

            Assert.Equal(data, dest.ToArray());
            Assert.Equal((1, 1), (started, finished));
            Assert.Equal(1.0, stats.Progress);
            Assert.Equal(data.Length, stats.BytesWritten);

            var stop = new ManualResetEvent(true);
            Assert.Equal(0, StreamHelper.CopyFrom(new MemoryStream(), new MemoryStream(data), new CopyFromArguments(null, TimeSpan.Zero) { StopEvent = stop }));
        }
    }
}
