/*
 * Downloads the resource at a command-line URL and saves it to a command-line file path.
 */
using System;

namespace getPicture
{
    class Program
    {
        static void Main(string[] args)
        {
            string[] command_args = System.Environment.GetCommandLineArgs();
            // Index 0 holds the program path, so two user arguments are needed; with fewer,
            // nothing happens.
            if (command_args.Length > 2)
            {
                string url = command_args[1];
                string path = command_args[2];
                using (System.Net.WebClient webcli = new System.Net.WebClient())
                {
                    webcli.DownloadFile(url, path);
                }
            }
        }
    }
}
