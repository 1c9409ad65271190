/*
 * Runs the server from the console. It registers a license file for the executing assembly, starts
 * a GettingStartedServerManager through the default application instance, prints each endpoint
 * with its status, and stops the server once the user presses Enter. Any exception is printed, and
 * the program waits for Enter before exiting.
 */
using NormeTra.UaBase;
using System;
using System.Reflection;

namespace YourCompany.GettingStarted
{
    class Program
    {
        #region Public Methods
        /// <summary>
        /// Main Method
        /// </summary>
        static void Main(string[] args)
        {
            try
            {
                // Add license for this application
                ApplicationLicenseManager.AddProcessLicenses(System.Reflection.Assembly.GetExecutingAssembly(), "License.lic");
                // start server.
                System.Console.WriteLine("Starting Server.");
                GettingStartedServerManager server = new GettingStartedServerManager();
                ApplicationInstance.Default.Start(server, null, server);

                // display endpoints.
                System.Console.WriteLine(String.Empty);

                System.Console.WriteLine("Listening at the following endpoints:");

                EndpointDescriptionCollection endpoints = ApplicationInstance.Default.Endpoints;
                // Each configured endpoint is printed with its status as reported by the running
                // server.
                for (int ii = 0; ii < endpoints.Count; ii++)
                {
                    StatusCode status = server.Application.GetEndpointStatus(endpoints[ii]);

                    if (status.IsNotGood)
                    {
                        System.Console.WriteLine("   {0}: Status={1}", endpoints[ii], status.ToString(true));
                    }
                    else
                    {
                        System.Console.WriteLine("   {0}: Status={1}", endpoints[ii], status.ToString(true));
                    }
                }

                System.Console.WriteLine(String.Empty);

                // run until the user presses enter.
                System.Console.WriteLine("Press <enter> to exit the program.");
                // Blocks the main thread; the server keeps running until a line is entered, then
                // Stop is called.
                System.Console.ReadLine();
                System.Console.WriteLine("Stopping Server.");
                server.Stop();
            }
            catch (Exception ex)
            {
                // display error message.
                System.Console.WriteLine("ERROR: {0}", ex.Message);
                // Stop is not called on this path; waiting keeps the error visible before the
                // console closes.
                System.Console.WriteLine("Press <enter> to exit the program.");
                System.Console.ReadLine();
            }
        }
        #endregion
    }
}
