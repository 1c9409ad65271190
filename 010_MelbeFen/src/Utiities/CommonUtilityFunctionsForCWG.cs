using System;
using System.IO;
using System.Linq;
using GTExternalFileParser;
using Utilities;

namespace Utiities
{
    /// <summary>
    /// Communication with the GOT through the data transfer tool (CommonUtilityData.DataTransferToolPath).
    /// Each command is built as the tool's arguments, run by CLIHelper, and its output checked: the
    /// tool ends with "Result: OK", or reports "Error: text" (command or PC side) or "GOT error: text"
    /// (the GOT does not answer or refuses).
    /// </summary>
    public static class CommonUtilityFunctionsForCWG
    {
        private const string ResultOK = "Result: OK";
        private const string ErrorPrefix = "Error: ";
        private const string GOTErrorPrefix = "GOT error: ";

        public static bool CheckDataTransfersPresence()
        {
            return File.Exists(CommonUtilityData.DataTransferToolPath);
        }

        /// <summary>
        /// The command interpreter of the system: cmd.exe on Windows, /bin/sh on Unix (Mono).
        /// </summary>
        public static bool CheckCommandPromptPresence()
        {
            return File.Exists(Path.DirectorySeparatorChar == '\\' ? Path.Combine(Environment.SystemDirectory, "cmd.exe") : "/bin/sh");
        }

        public static bool CheckCommunicateWithGOTXMLPresence()
        {
            return File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.CommunicateWithGOTFile);
        }

        /// <summary>
        /// Drive letter of a source drive index (0 is A).
        /// </summary>
        public static string GetSourceDriveLetterFromSelectedIndex(int index)
        {
            return ((SourceDriveAlphabet)index).ToString();
        }

        /// <summary>
        /// Communication setting for the serial/USB interface.
        /// </summary>
        public static string BuildCommunicationSettingCommand(int timeout, int retryTimes)
        {
            return "/setting /interface:usb /timeout:" + timeout + " /retry:" + retryTimes;
        }

        /// <summary>
        /// Communication setting for Ethernet.
        /// </summary>
        public static string BuildCommunicationSettingCommand(string ipAddress, int portNo, int timeout, int retryTimes)
        {
            return "/setting /interface:ethernet /ip:" + ipAddress + " /port:" + portNo + " /timeout:" + timeout + " /retry:" + retryTimes;
        }

        public static Tuple<string, bool> ExecuteCommunicationSettingCommand(string command)
        {
            return Execute(command);
        }

        public static Tuple<string, ResponseTypes> CheckIfCommunicationSettingIsSuccessfulNew(string output)
        {
            return CheckResponse(output);
        }

        public static string BuildCommunicationTestCommand()
        {
            return "/test";
        }

        public static Tuple<string, bool> ExecuteCommunicationTestCommand(string command)
        {
            return Execute(command);
        }

        /// <summary>
        /// True when the GOT answered; otherwise the tool's text (empty when it gave none).
        /// </summary>
        public static Tuple<string, bool> CheckIfCommunicationTestIsSuccessful(string output)
        {
            Tuple<string, ResponseTypes> response = CheckResponse(output);
            return new Tuple<string, bool>(response.Item1, response.Item2 == ResponseTypes.Success);
        }

        public static string BuildGetDriveInfoCommand(string driveLetter)
        {
            return "/driveinfo /drive:" + driveLetter;
        }

        public static Tuple<string, bool> ExecuteGetDriveInfo(string command)
        {
            return Execute(command);
        }

        /// <summary>
        /// On success the listing: one path a line, "A:\dir\file.G2R".
        /// </summary>
        public static Tuple<string, ResponseTypes> CheckIfGetDriveInfoIsSuccessful(string output)
        {
            return CheckResponse(output);
        }

        /// <summary>
        /// Reads the resource files (quoted paths, as ResourceDataSelectionViewModel.ResourceFileStringToCWGVM
        /// holds them) into the destination folder, with the data password of the GOT.
        /// </summary>
        public static string BuildReadResourceDataCommand(string resourceFiles, string destinationFolder, string dataPassword)
        {
            return "/read /dest:" + Quote(destinationFolder) + " /password:" + Quote(dataPassword) + " " + resourceFiles;
        }

        public static Tuple<string, ResponseTypes> ExecuteReadResourceDataCommand(string command)
        {
            return CheckResponse(Execute(command).Item1);
        }

        /// <summary>
        /// Runs the tool; Item2 is false when it could not be run.
        /// </summary>
        private static Tuple<string, bool> Execute(string command)
        {
            try
            {
                string result = string.Empty;
                new CLIHelper(CommonUtilityData.DataTransferToolPath).ExecuteCommmand(command, ref result);
                return new Tuple<string, bool>(result, true);
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
                return new Tuple<string, bool>(string.Empty, false);
            }
        }

        /// <summary>
        /// Success with the lines before the result line, or the tool's error text.
        /// </summary>
        private static Tuple<string, ResponseTypes> CheckResponse(string output)
        {
            string[] lines = (output ?? string.Empty).Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            if (lines.Contains(ResultOK))
            {
                return new Tuple<string, ResponseTypes>(string.Join(Environment.NewLine, lines.Where(line => line != ResultOK)), ResponseTypes.Success);
            }
            string gotError = lines.FirstOrDefault(line => line.StartsWith(GOTErrorPrefix));
            if (gotError != null)
            {
                return new Tuple<string, ResponseTypes>(gotError.Substring(GOTErrorPrefix.Length), ResponseTypes.GOTErrorResponse);
            }
            string error = lines.FirstOrDefault(line => line.StartsWith(ErrorPrefix));
            if (error != null)
            {
                return new Tuple<string, ResponseTypes>(error.Substring(ErrorPrefix.Length), ResponseTypes.InformationPresentInResponse);
            }
            return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.OperationNotSuccesful);
        }

        /// <summary>
        /// One argument in quotes; quotes in it and backslashes before the closing quote escaped.
        /// </summary>
        private static string Quote(string value)
        {
            string escaped = value.Replace("\"", "\\\"");
            return "\"" + escaped + new string('\\', escaped.Length - escaped.TrimEnd('\\').Length) + "\"";
        }
    }
}
