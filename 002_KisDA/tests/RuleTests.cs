/*
 * Calls frmMain's private methods by reflection, so each rule is checked without the window. Out
 * parameters are read back from the same object array, which MethodInfo.Invoke updates after the
 * call.
 */
using System;
using System.IO;
using System.Net;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace KisDA.Tests
{
    // The rules that the archiving jobs rest on, through frmMain's own private steps.
    public class RuleTests : IClassFixture<DataLogger>
    {
        private readonly DataLogger _logger;

        public RuleTests(DataLogger logger)
        {
            _logger = logger;
        }

        private static void Call(frmMain form, string name, object[] args)
        {
            try
            {
                // name must match a private instance method; exceptions thrown inside it are
                // unwrapped below, so Assert.Throws sees the real type.
                typeof(frmMain).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
        }

        [Fact]
        public void HourlyProcessingConvertsToInchPoundMphAndFillsThirteenAxles()
        {
            string dir = DataLogger.NewFolder();
            DateTime time = DataLogger.TwoDaysAgo.AddHours(7.5);
            // The two lines before the records produce no output: four input lines give two output
            // lines.
            File.WriteAllLines(Path.Combine(dir, "raw.txt"), new[]
            {
                "1,before,the,header",
                "VehicleId,column names",
                DataLogger.Record(1, time, "kg,km/h,m", 2),
                DataLogger.Record(2, time, "lb,mph,in", 14),
            });
            // The third slot receives the method's bool out value, which must be false here.
            object[] args = { Path.Combine(dir, "raw.txt"), new StreamWriter(Path.Combine(dir, "out.kis")), null };
            using (var form = new frmMain())
                Call(form, "hourlyProcessing", args);
            ((StreamWriter)args[1]).Close();

            Assert.False((bool)args[2]);
            string[] lines = File.ReadAllLines(Path.Combine(dir, "out.kis"));
            Assert.Equal(2, lines.Length);
            string imperialAxles = "";
            // Only 13 axle groups are expected for the 14-axle record. The first spacing is 0 and
            // the rest 4, and lb, mph and in values pass through unchanged.
            for (int i = 0; i < 13; i++)
                imperialAxles += i == 0 ? ",2500,2400,0" : ",2500,2400,4";
            // 3/4 joins column 6 (3) and column 8 (4) of the record.
            Assert.Equal("2,07:30:00,250,2,3/4,1,2.5,1.5,0.4,10,10000,100,14" + imperialAxles, lines[0]);
            // The metric values are converted: 10 m to 394 in, 10000 kg to 22046 lb, 100 km/h to
            // 62.1 mph, 2500 and 2400 kg to 5512 and 5291 lb, and 4 m to 157 in. The 33 commas are
            // 11 empty three-field groups that fill out 13 axles.
            Assert.Equal("1,07:30:00,250,2,3/4,1,2.5,1.5,0.4,394,22046,62.1,2,5512,5291,0,5512,5291,157" + new string(',', 33), lines[1]);
        }

        [Fact]
        public void ArchSingleDayNamesTheFileBySiteAndFlagsAnEmptyDay()
        {
            frmMain._appPath = _logger.NewProgramFolder("admin", "");
            using (var form = new frmMain())
            {
                object[] day = { DataLogger.TwoDaysAgo, null };
                Call(form, "archSingleDay", day);
                object[] emptyDay = { DataLogger.TwoDaysAgo.AddDays(-3), null };
                Call(form, "archSingleDay", emptyDay);

                // Site ID 7 gives 007 in the file name. The three lines are the header plus
                // records 11 and 12; a day without records keeps only the header and sets the
                // flag.
                Assert.False((bool)day[1]);
                Assert.Equal(3, File.ReadAllLines(Path.Combine(frmMain._appPath, DataLogger.TwoDaysAgo.ToString("yyyyMMdd") + ".007.kis")).Length);
                Assert.True((bool)emptyDay[1]);
                Assert.Single(File.ReadAllLines(Path.Combine(frmMain._appPath, DataLogger.TwoDaysAgo.AddDays(-3).ToString("yyyyMMdd") + ".007.kis")));
            }
        }

        [Fact]
        public void ArchSingleDayFailsOnAWrongPassword()
        {
            frmMain._appPath = _logger.NewProgramFolder("wrong", "");
            using (var form = new frmMain())
            {
                // The stub answers 401 to the wrong password, and the WebException carries that
                // response.
                var refused = Assert.Throws<WebException>(() => Call(form, "archSingleDay", new object[] { DataLogger.TwoDaysAgo, null }));
                Assert.Equal(HttpStatusCode.Unauthorized, ((HttpWebResponse)refused.Response).StatusCode);
            }
            // the output file is closed with its header, and the progress window with it
            Assert.Single(File.ReadAllLines(Path.Combine(frmMain._appPath, DataLogger.TwoDaysAgo.ToString("yyyyMMdd") + ".007.kis")));
            Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), form => form is frmProgress);
        }

        [Fact]
        public void AutoRunLogsALastArcDateThatIsNoDateAndDownloadsNothing()
        {
            // A lastArcDate that is not a date is logged, and autorun then downloads nothing.
            frmMain._appPath = _logger.NewProgramFolder("admin", "no date");
            using (var form = new frmMain())
                Call(form, "autorun", new object[0]);

            Assert.Contains("Conversion to Date from the string retrieved from Setting.xml failed.", File.ReadAllText(Path.Combine(frmMain._appPath, "log.txt")));
            Assert.Empty(Directory.GetFiles(frmMain._appPath, "*.kis"));
        }
    }
}
