using System;
using System.Drawing;
using System.IO;
using Xunit;

namespace SelraLia.Tests
{
    // The tests set G7PATH to a folder of their own, so they run one after the other (one class).
    public class GG7Tests : IDisposable
    {
        private readonly string _oldGPath = Environment.GetEnvironmentVariable("G7PATH");
        private readonly string _gPath = Path.Combine(Path.GetTempPath(), "SelraLiaTests-" + Guid.NewGuid().ToString("N"));

        public GG7Tests()
        {
            Directory.CreateDirectory(Path.Combine(_gPath, "Ini"));
            Environment.SetEnvironmentVariable("G7PATH", _gPath);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("G7PATH", _oldGPath);
            Directory.Delete(_gPath, true);
        }

        [Fact]
        public void GPathComesFromG7PATH()
        {
            Assert.Equal(_gPath, GG7.GetGPath());
        }

        [Fact]
        public void SharedPathIsGPathUntilSetThenKeepsTheOtherSettings()
        {
            File.WriteAllLines(Path.Combine(_gPath, "Ini", "GBasic.ini"),
                new[] { "[Database]", "Language=FR", "[ixnorel]", "Version=18.1.0.0" });
            Assert.Equal(_gPath, GG7.GetGSharedPath());

            GG7.SetGSharedPath("/srv/shared");
            GG7.SetGSharedPath("/srv/shared2");

            Assert.Equal("/srv/shared2", GG7.GetGSharedPath());
            Assert.Equal(Path.Combine("/srv/shared2", "ServicePack"), GG7.GetServicePackFolder());
            Assert.Equal("18.1.0.0", GG7.GetAppInstallVersion());
            string[] lines = File.ReadAllLines(Path.Combine(_gPath, "Ini", "GBasic.ini"));
            Assert.Equal(new[] { "[Database]", "Language=FR", "[ixnorel]", "Version=18.1.0.0", "GSHAREDPATH=/srv/shared2" }, lines);
        }

        [Fact]
        public void TraceWritesOnlyLevelsUpToTheSourceLevel()
        {
            File.WriteAllLines(Path.Combine(_gPath, "Ini", "GTrace.ini"), new[] { "[TraceLevel]", "GSale=Warning" });
            var trace = new GTrace(TraceSourceEnum.GSale);
            trace.Print(TraceLevel.Error, "failed {0}", 42);
            trace.Print(TraceLevel.Info, "hidden");
            trace.Print(TraceLevel.Off, "never");

            string[] lines = File.ReadAllLines(Path.Combine(_gPath, "Log", "gsale.log"));
            Assert.Single(lines);
            Assert.EndsWith("Error   failed 42", lines[0]);

            // Without a setting a source traces up to Info.
            var other = new GTrace(TraceSourceEnum.GMDB);
            Assert.True(other.IsTraceEnabled(TraceLevel.Info));
            Assert.False(other.IsTraceEnabled(TraceLevel.Verbose));

            trace.DeleteTraceFile();
            Assert.False(File.Exists(Path.Combine(_gPath, "Log", "gsale.log")));
        }

        [Fact]
        public void Barcode2Of5InterleavesTheDigitPairs()
        {
            // "7" becomes "07": 0 = nnwwn in the bars, 7 = nnnww in the spaces; narrow 1, wide 3.
            using (var bitmap = Barcode.DrawBarcode2Of5Interleaved("7", 5, 1, 3))
            {
                string bars = "";
                for (int x = 0; x < bitmap.Width; x++)
                {
                    bars += bitmap.GetPixel(x, 2).R == 0 ? "1" : "0";
                }
                Assert.Equal("1010" + "1" + "0" + "1" + "0" + "111" + "0" + "111" + "000" + "1" + "000" + "11101", bars);
                Assert.Equal(5, bitmap.Height);
            }
        }
    }
}
