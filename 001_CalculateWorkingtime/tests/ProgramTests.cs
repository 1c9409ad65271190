/*
 * Runs the built program under Mono as a separate process against an ODBC data source named
 * ZalleviaMES, then checks what it printed and what it wrote back. The static constructor runs the
 * database start script once and copies its exported variables into this process, so that both the
 * ODBC queries and the child processes inherit them. Each test first calls ClearResults to reset
 * work plan 1 and reseed six finished steps, then runs the program and compares the rows,
 * flattened to text by Values.
 */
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
    // seeded finished steps of work plan 1: orders 901 and 902, steps 10 -> 20 -> 30.
    public class ProgramTests
    {
        /// <summary>
        /// Runs once, before the first test in this class. Every later ODBC connection and Mono
        /// child depends on the environment variables it sets.
        /// </summary>
        static ProgramTests()
        {
            // Walks up from the test output folder, one parent at a time, until a folder holding
            // stubs/AccessDb/start.sh is found.
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(dir, "stubs", "AccessDb", "start.sh"))) dir = Path.GetDirectoryName(dir);
            string output = Run("bash", Path.Combine(dir, "stubs", "AccessDb", "start.sh"), out int rc);
            // The script's own output is the failure message, so a failed start shows why it
            // failed.
            Assert.True(rc == 0, output);
            // Only lines of the form "export NAME=value" are taken; every other line of output is
            // ignored.
            foreach (string line in output.Split('\n').Where(l => l.StartsWith("export ")))
            {
                // Substring(7) drops the "export " prefix. The split is limited to two parts, so a
                // value that itself contains '=' stays whole.
                string[] kv = line.Substring(7).Split(new[] { '=' }, 2);
                // The value is trimmed, which also removes a trailing '\r' left by the split on
                // '\n'.
                Environment.SetEnvironmentVariable(kv[0], kv[1].Trim());
            }
        }

        /// <summary>
        /// Starts the process without a shell and returns its standard output followed by its
        /// standard error as one string.
        /// </summary>
        static string Run(string file, string args, out int exitCode)
        {
            var psi = new ProcessStartInfo(file, args) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true };
            using (Process p = Process.Start(psi))
            {
                // Standard output is read to its end first and standard error afterwards, so the
                // two streams are not interleaved.
                string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
                p.WaitForExit();
                exitCode = p.ExitCode;
                return output;
            }
        }

        static string RunProgram(string argument)
        {
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CalculateWorkingtime.exe");
            // The executable path is quoted so that a path containing spaces reaches Mono as one
            // argument.
            string output = Run("mono", "\"" + exe + "\" " + argument, out int rc);
            // A non-zero exit code fails the test, with the program's output as the message.
            Assert.True(rc == 0, output);
            return output;
        }

        /// <summary>
        /// Also runs UPDATE and DELETE statements: Fill executes any SQL text, and for those
        /// statements it leaves the table empty.
        /// </summary>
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

        // The seeded finished steps (seed.sql) with empty results; MES4 may have deleted finished orders meanwhile.
        static void ClearResults()
        {
            // Clears the calculated working time and sets the transport time to 0 on every step of
            // work plan 1. NonNumericArgumentWritesNothing expects exactly these values afterwards
            // ("-" and 0).
            Query("UPDATE tblStepDef SET WorkingTimeCalc = NULL, TransportTime = 0 WHERE WPNo = 1");
            Query("DELETE FROM tblFinStep WHERE WPNo = 1");
            // Start and end offsets in seconds, taken in pairs per row: row i uses seconds[2i] and
            // seconds[2i+1]. For example, row 0 runs 0–60 and row 3 runs 3600–3680.
            int[] seconds = { 0, 60, 90, 210, 270, 300, 3600, 3680, 3700, 3800, 3840, 3890 };
            using (var con = new OdbcConnection("Dsn=ZalleviaMES"))
            using (var cmd = new OdbcCommand("INSERT INTO tblFinStep (WPNo, StepNo, ONo, OPos, NextStepNo, TransportTime, [Start], [End]) VALUES (1, ?, ?, 1, ?, NULL, ?, ?)", con))
            {
                con.Open();
                // Six rows in total: i 0–2 belong to order 901 and i 3–5 to order 902, each with
                // steps 10, 20 and 30.
                for (int i = 0; i < 6; i++)
                {
                    cmd.Parameters.Clear();
                    // i % 3 gives 0, 1 or 2, which maps to step 10, 20 or 30.
                    cmd.Parameters.AddWithValue("@StepNo", (i % 3 + 1) * 10);
                    // Integer division gives 901 for i below 3 and 902 from i = 3 on.
                    cmd.Parameters.AddWithValue("@ONo", 901 + i / 3);
                    // Each step points to the next one; the last step, 30, gets 0.
                    cmd.Parameters.AddWithValue("@NextStepNo", new[] { 20, 30, 0 }[i % 3]);
                    // Every start and end is a fixed base time plus that row's offset.
                    cmd.Parameters.AddWithValue("@Start", new DateTime(2024, 1, 15, 8, 0, 0).AddSeconds(seconds[2 * i]));
                    cmd.Parameters.AddWithValue("@End", new DateTime(2024, 1, 15, 8, 0, 0).AddSeconds(seconds[2 * i + 1]));
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Writes each row as its columns joined by "/", with a database null shown as "-", and
        /// separates the rows with spaces. For example, "20/110/25".
        /// </summary>
        static string Values(string sql) =>
            string.Join(" ", Query(sql).Rows.Cast<DataRow>().Select(r => string.Join("/", r.ItemArray.Select(v => v is DBNull ? "-" : Convert.ToString(v)))));

        [Fact]
        public void WorkPlanNumberWritesWorkingAndTransportTimes()
        {
            ClearResults();
            string output = RunProgram("1");

            // The working times follow from the seeded durations. Step 20 lasts 120 s in order 901
            // (90–210) and 100 s in order 902 (3700–3800), giving the expected 110.
            Assert.Contains("StepNo: 20 Time: 110", output);
            // Transport time is the gap between a step's start and the end of the step before it.
            // Step 20 has 90−60 = 30 in order 901 and 3700−3680 = 20 in order 902, and 25 lies
            // between them.
            Assert.Equal("10/70/0 20/110/25 30/40/50", Values("SELECT StepNo, WorkingTimeCalc, TransportTime FROM tblStepDef WHERE WPNo = 1 ORDER BY StepNo"));
            // A first step has no predecessor: its transport time stays empty.
            Assert.Equal("901/10/- 901/20/30 901/30/60 902/10/- 902/20/20 902/30/40",
                Values("SELECT ONo, StepNo, TransportTime FROM tblFinStep WHERE WPNo = 1 ORDER BY ONo, StepNo"));
        }

        [Fact]
        public void NonNumericArgumentWritesNothing()
        {
            ClearResults();
            // The argument is not a plain number, and the program must then print nothing, exit
            // with 0 and leave both tables as ClearResults left them.
            string output = RunProgram("1;DELETE");

            Assert.Equal("", output.Trim());
            Assert.Equal("10/-/0 20/-/0 30/-/0", Values("SELECT StepNo, WorkingTimeCalc, TransportTime FROM tblStepDef WHERE WPNo = 1 ORDER BY StepNo"));
            // All six rows still hold the null TransportTime that ClearResults inserted.
            Assert.Equal("- - - - - -", Values("SELECT TransportTime FROM tblFinStep WHERE WPNo = 1"));
        }
    }
}
