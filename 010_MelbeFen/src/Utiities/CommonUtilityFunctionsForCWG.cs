using System;
using System.IO;
using Utilities;

namespace Utiities
{
    /// <summary>
    /// Communication with the GOT through the data transfer tool (CommonUtilityData.DataTransferToolPath).
    /// The presence checks are complete; the commands of the tool belong to the device-transfer
    /// work and are not written yet (they throw NotSupportedException).
    /// </summary>
    public static class CommonUtilityFunctionsForCWG
    {
        public static bool CheckDataTransfersPresence()
        {
            return File.Exists(CommonUtilityData.DataTransferToolPath);
        }

        public static bool CheckCommandPromptPresence()
        {
            return File.Exists(Path.Combine(Environment.SystemDirectory, "cmd.exe"));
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

        public static string BuildCommunicationSettingCommand(int timeout, int retryTimes)
        {
            throw new NotSupportedException();
        }

        public static string BuildCommunicationSettingCommand(string ipAddress, int portNo, int timeout, int retryTimes)
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, bool> ExecuteCommunicationSettingCommand(string command)
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, ResponseTypes> CheckIfCommunicationSettingIsSuccessfulNew(string output)
        {
            throw new NotSupportedException();
        }

        public static string BuildCommunicationTestCommand()
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, bool> ExecuteCommunicationTestCommand(string command)
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, bool> CheckIfCommunicationTestIsSuccessful(string output)
        {
            throw new NotSupportedException();
        }

        public static string BuildGetDriveInfoCommand(string driveLetter)
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, bool> ExecuteGetDriveInfo(string command)
        {
            throw new NotSupportedException();
        }

        public static Tuple<string, ResponseTypes> CheckIfGetDriveInfoIsSuccessful(string output)
        {
            throw new NotSupportedException();
        }
    }
}
