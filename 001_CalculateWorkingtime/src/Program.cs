/*
 * Reads a workplan number from the command line and derives step timings from finished-step
 * records in an Access database reached over ODBC. It runs three phases in order: average step
 * durations go to step definitions, then per-record transport gaps go back to the finished steps,
 * then the averages of those gaps go to step definitions. The third phase reads the TransportTime
 * values that the second phase writes, so the order cannot change. Every query and update goes
 * through SqlCommand, which returns the result as a DataTable.
 */
using System;
using System.Data.Odbc;
using System.Data;
using Microsoft.CSharp.RuntimeBinder;

namespace CalculateWorkingtime
{
    class Program
    {
        static void Main(string[] args)
        {

            // Index 0 holds the program path, so the workplan number is at index 1; with no
            // argument the program does nothing.
            string[] cmds = Environment.GetCommandLineArgs();
            if (cmds.Length > 1)
            {
                string wpno = cmds[1];
                int wpnoNumber;
                // A non-integer argument ends the program without output. Re-formatting the parsed
                // value turns "007" into "7", so only digits reach the query text.
                if (!int.TryParse(wpno, out wpnoNumber))
                {
                    return;
                }
                wpno = wpnoNumber.ToString();

                OdbcConnection OdbcCon = null;
                
                OdbcCon = new OdbcConnection();
                OdbcCommand dbCommand = new OdbcCommand();
                // The DSN uses the Access driver, which is why the queries use DateDiff and
                // bracketed column names.
                OdbcCon.ConnectionString = "Dsn=ZalleviaMES;driverid=25;fil=MS Access;maxbuffersize=2048;pagetimeout=5";
                dbCommand.Connection = OdbcCon;
                OdbcCon.Open();


                // set working time
                DataTable dt = SqlCommand("SELECT tblFinStep.WPNo, tblFinStep.StepNo, Avg(DateDiff('s',[Start],[End])) AS Diff FROM tblFinStep GROUP BY tblFinStep.WPNo, tblFinStep.StepNo HAVING (((tblFinStep.WPNo) = " + wpno + "));", OdbcCon);
                System.Console.WriteLine("Set working times for workplan number " + wpno);
                // Each row holds one step of this workplan with its average Start-to-End time in
                // seconds; runs of 30 s and 50 s give a Diff of 40.
                foreach (DataRow dr in dt.Rows)
                {
                    if (dr["Diff"] != null)
                    {
                        try
                        {
                            // A fractional average is rounded to the nearest integer. A DBNull
                            // value throws here, and the empty catch skips that step.
                            int time = Convert.ToInt32(dr["Diff"]);
                            Console.WriteLine("StepNo: " + dr["StepNo"] + " Time: " + time);
                            SqlCommand("UPDATE tblStepDef SET WorkingTimeCalc = " + time + "  WHERE WPNo=" + dr["WPNo"] + " AND StepNo = " + dr["StepNo"] + " ",  OdbcCon);
                        }
                        catch { }
                    }
                }
                
                
                // set transport time


                OdbcCon.Close();
                OdbcCon.Open();

                // Get the finished steps in the correct order
                DataTable dt2 = SqlCommand("SELECT tblFinStep.ONo, tblFinStep.OPos, tblFinStep.StepNo FROM tblFinStep WHERE (((tblFinStep.WPNo)=" + wpno + ")) ORDER BY tblFinStep.ONo DESC , tblFinStep.OPos DESC , tblFinStep.StepNo;", OdbcCon);
                System.Console.WriteLine("Set transport times for workplan number " + wpno);
                foreach (DataRow dr2 in dt2.Rows)
                {
                    
                    try{
                        // Takes the record in the same order position whose NextStepNo points to
                        // this step, and measures the seconds from its End to this step's Start.
                        // For example, a predecessor ending at 10:00:00 and this step starting at
                        // 10:00:25 gives 25.
                        DataTable dt3 = SqlCommand("SELECT DateDiff('s',(SELECT TOP 1 tblFinStep.[End] FROM tblFinStep WHERE (((tblFinStep.WPNo)=" + wpno + ") AND ((tblFinStep.ONo)=" + dr2["ONo"] + ") AND ((tblFinStep.OPos)=" + dr2["OPos"] + ") AND ((tblFinStep.NextStepNo)=" + dr2["StepNo"] + ")) ),[Start]) AS Transport FROM tblFinStep WHERE (((tblFinStep.WPNo)=" + wpno + ") AND ((tblFinStep.ONo)=" + dr2["ONo"] + ") AND ((tblFinStep.OPos)=" + dr2["OPos"] + ") AND ((tblFinStep.StepNo)=" + dr2["StepNo"] + "))", OdbcCon);
                        // When there is no predecessor, Transport is null; the cast then throws
                        // InvalidCastException, which is printed before the loop moves on.
                        if (dt3.Rows.Count > 0)
                        {
                            int time = Convert.ToInt32(dt3.Rows[0]["Transport"]);
                            Console.WriteLine("StepNo: " + dr2["StepNo"] + " Transport Time: " + time);
                            // The update matches on ONo, OPos and StepNo only, not on WPNo.
                            SqlCommand("UPDATE tblFinStep SET TransportTime = " + time + "  WHERE  (((tblFinStep.ONo)=" + dr2["ONo"] + ") AND ((tblFinStep.OPos)=" + dr2["OPos"] + ") AND ((tblFinStep.StepNo)=" + dr2["StepNo"] + "))", OdbcCon);
                        }
                    }catch(InvalidCastException ex)
                    {
                        Console.WriteLine(ex.ToString());
                    }
                }

                // close database connection
                OdbcCon.Close();

                // set planed transport times
                Console.WriteLine("Set planed transport times for workplan number " + wpno);

                OdbcCon.Open();
                DataTable dtSetPlanedTransportTimes = SqlCommand("SELECT tblFinStep.WPNo, tblFinStep.StepNo, Avg(tblFinStep.TransportTime) AS Diff FROM tblFinStep GROUP BY tblFinStep.WPNo, tblFinStep.StepNo HAVING (((tblFinStep.WPNo)=" + wpno + "));", OdbcCon);
                foreach(DataRow dr in dtSetPlanedTransportTimes.Rows)
                {
                    try{
                        // Int16 holds up to 32767 seconds. A larger average throws
                        // OverflowException, which the empty catch swallows.
                        Int16 time = Convert.ToInt16(dr["Diff"]);
                        Console.WriteLine("StepNo: " + dr["StepNo"] + " Time: " + time);
                        SqlCommand("UPDATE tblStepDef SET TransportTime = " + time + "  WHERE WPNo = " + dr["WPNo"] + " AND StepNo = " + dr["StepNo"] + " ", OdbcCon);
                    }catch{}
                }
            }
        }


        // puts out Datatable with the query
        public static DataTable SqlCommand(string SQL, OdbcConnection Con)
        {
            DataTable dtable = new DataTable();
            OdbcDataAdapter da = new OdbcDataAdapter(SQL, Con);
            OdbcCommandBuilder cb = new OdbcCommandBuilder(da);
            try
            {
                // For an UPDATE, Fill still executes the statement and yields an empty table. Any
                // database error is written to the console and passed on to the caller.
                da.Fill(dtable);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.ToString());
                // The exception is rethrown with its original stack, so callers see the database
                // error after it has been logged.
                throw;
            }
            return dtable;
        }

    }
}
