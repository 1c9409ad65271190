using System;
using System.Data;
using System.Data.Odbc;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace CalculateWorkingtime.Tests
{
    // Runs CalculateWorkingtime.exe under Mono on the database stand-in (stubs/AccessDb/start.sh), on the
    // seeded finished steps of work plan 1: orders 1001 and 1002, steps 10 -> 20 -> 30.
    public class ProgramTests
    {
        static ProgramTests()
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "stubs", "AccessDb", "start.sh"))) dir = Path.GetDirectoryName(dir);
            string output = Run("bash", Path.Combine(dir, "stubs", "AccessDb", "start.sh"), out int rc);
            Assert.True(rc == 0, output);
            foreach (string line in output.Split('\n').Where(l => l.StartsWith("export ")))
            {
                string[] kv = line.Substring(7).Split(new[] { '=' }, 2);
                Environment.SetEnvironmentVariable(kv[0], kv[1].Trim());
            }
        }

        static string Run(string file, string args, out int exitCode)
        {
            var psi = new ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (Process p = Process.Start(psi))
            {
                string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
                p.WaitForExit();
                exitCode = p.ExitCode;
                return output;
            }
        }

        static string RunProgram(string argument)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CalculateWorkingtime.exe");
            string output = Run("mono", "\"" + exe + "\" " + argument, out int rc);
            Assert.True(rc == 0, output);
            return output;
        }

        static DataTable Query(string sql)
        {
            using (var con = new OdbcConnection("Dsn=ZalleviaMES"))
            using (var da = new OdbcDataAdapter(sql, con))
            {
                var dt = new DataTable();
                da.Fill(dt);
                return dt;
            }
        }

        static void ClearResults()
        {
            Query("UPDATE tblStepDef SET WorkingTimeCalc = NULL, TransportTime = 0 WHERE WPNo = 1");
            Query("UPDATE tblFinStep SET TransportTime = NULL WHERE WPNo = 1");
        }

        static string Values(string sql) =>
            string.Join(" ", Query(sql).Rows.Cast<DataRow>().Select(r => string.Join("/", r.ItemArray.Select(v => v is DBNull ? "-" : Convert.ToString(v)))));

        [Fact]
        public void WorkPlanNumberWritesWorkingAndTransportTimes()
        {
            ClearResults();
            string output = RunProgram("1");

            Assert.Contains("StepNo: 20 Time: 110", output);
            Assert.Equal("10/70/0 20/110/25 30/40/50", Values("SELECT StepNo, WorkingTimeCalc, TransportTime FROM tblStepDef WHERE WPNo = 1 ORDER BY StepNo"));
            // A first step has no predecessor: its transport time stays empty.
            Assert.Equal("1001/10/- 1001/20/30 1001/30/60 1002/10/- 1002/20/20 1002/30/40",
                Values("SELECT ONo, StepNo, TransportTime FROM tblFinStep WHERE WPNo = 1 ORDER BY ONo, StepNo"));
        }

        [Fact]
        public void NonNumericArgumentWritesNothing()
        {
            ClearResults();
            string output = RunProgram("1;DELETE");

            Assert.Equal("", output.Trim());
            Assert.Equal("10/-/0 20/-/0 30/-/0", Values("SELECT StepNo, WorkingTimeCalc, TransportTime FROM tblStepDef WHERE WPNo = 1 ORDER BY StepNo"));
            Assert.Equal("- - - - - -", Values("SELECT TransportTime FROM tblFinStep WHERE WPNo = 1"));
        }
    }
}
