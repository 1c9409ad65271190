/*
 * Tests reading files from the GOT. The constructor lays out a GOT folder under Root with one
 * drive of two folders, a file at the drive's top and a data password file, points
 * GTDATATRANSFER_ROOT at it and gives the shared tool settings a fresh CommunicateWithGOT.
 * DriveTree runs the communication setting and drive info commands and builds the dialog's tree.
 * Select ticks files in that tree and hands the selection over before ReadResourceData runs. The
 * last test installs the default settings file and saves it back through SerializerExtensions.
 */
using System;
using System.IO;
using System.Linq;
using System.Resources;
using System.Runtime.Serialization;
using System.Threading.Tasks;
using MelbeFen.CommunicateWithGOT.ViewModel;
using MelbeFen.Helper;
using Model.Configuration;
using Utiities;
using Utilities;
using Xunit;

namespace MelbeFen.Tests
{
    /// <summary>
    /// Reading resource files from the GOT through the data transfer tool's stand-in (beside the
    /// test assembly, as beside MelbeFen.exe), which serves the GOT from a folder.
    /// </summary>
    public class CommunicateWithGOTTests : SettingsFolderFixture
    {
        /// <summary>
        /// Absolute path of the PC folder that reads copy into; the refusal tests check that it
        /// stays empty.
        /// </summary>
        private readonly string destination;

        public CommunicateWithGOTTests()
        {
            // The GOT on the serial/USB interface: drive A with two folders, a project file that
            // is no resource data, and a data password.
            string drive = Path.Combine(Root, "GOT", "USB", "A");
            Directory.CreateDirectory(Path.Combine(drive, "ALARM"));
            Directory.CreateDirectory(Path.Combine(drive, "OPELOG"));
            File.WriteAllText(Path.Combine(drive, "ALARM", "SYSALM.G2A"), "alarm log");
            File.WriteAllText(Path.Combine(drive, "OPELOG", "OPE0001.G2O"), "operation log");
            // A second SYSALM.G2A in another folder lets the duplicate test select two files of
            // one name.
            File.WriteAllText(Path.Combine(drive, "OPELOG", "SYSALM.G2A"), "second alarm log");
            File.WriteAllText(Path.Combine(drive, "PROJECT.GTX"), "project");
            // The data password sits beside the drive folders under USB; the reading tests pass
            // the same text as DataPassword, and the refusal test passes another.
            File.WriteAllText(Path.Combine(Root, "GOT", "USB", "DataPassword.txt"), "pass1234");
            destination = Directory.CreateDirectory(Path.Combine(Root, "PC")).FullName;
            // Process-wide; Dispose clears it again, so no later test class finds this folder.
            Environment.SetEnvironmentVariable("GTDATATRANSFER_ROOT", Path.Combine(Root, "GOT"));
            // A new settings object, so Timeout, RetryTimes and the other values are the class's
            // defaults and not what an earlier test left in the shared instance.
            ToolSettingsData.Instance.CommunicateWithGOT = new Model.Configuration.CommunicateWithGOT();
        }

        public override void Dispose()
        {
            // Null removes the variable from the process.
            Environment.SetEnvironmentVariable("GTDATATRANSFER_ROOT", null);
            base.Dispose();
        }

        private static string Text(string key)
        {
            // Looks the key up in the resources of the assembly that holds
            // CommunicateWithGOTViewModel, under the current UI culture, so the tests compare
            // against the texts the view model reports.
            return new ResourceManager("MelbeFen.Properties.Resources", typeof(CommunicateWithGOTViewModel).Assembly).GetString(key);
        }

        /// <summary>
        /// What ResourceDataSelectionViewModel.OnGetDriveInfoButtonClick does, without its WPF tree view
        /// (WPF does not load under Mono): communication setting, drive info, PrepareTree.
        /// </summary>
        private static MenuItem DriveTree(ResourceDataSelectionViewModel selection)
        {
            // Timeout and RetryTimes come from the fresh settings that the constructor installed.
            var settings = ToolSettingsData.Instance.CommunicateWithGOT;
            Tuple<string, bool> setting = CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(
                CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(settings.Timeout, settings.RetryTimes));
            // A setting the tool does not accept stops the test here, before any drive is listed.
            Assert.Equal(ResponseTypes.Success, CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(setting.Item1).Item2);
            Tuple<string, bool> driveInfo = CommonUtilityFunctionsForCWG.ExecuteGetDriveInfo(CommonUtilityFunctionsForCWG.BuildGetDriveInfoCommand("A"));
            Assert.True(driveInfo.Item2);
            // Item1 is the listing text; Item2 says whether the tool answered with success.
            Tuple<string, ResponseTypes> listing = CommonUtilityFunctionsForCWG.CheckIfGetDriveInfoIsSuccessful(driveInfo.Item1);
            Assert.Equal(ResponseTypes.Success, listing.Item2);
            // The root is titled as drive A before PrepareTree runs; the full paths the tests
            // expect begin with A:\.
            selection.Root.Title = "A:";
            return selection.PrepareTree(listing.Item1);
        }

        /// <summary>
        /// The selection dialog's view model as its constructor leaves the parts PrepareTree and
        /// PrepareString use (the constructor itself builds WPF commands).
        /// </summary>
        private static ResourceDataSelectionViewModel SelectionViewModel()
        {
            // GetUninitializedObject skips every constructor, so all fields start null or zero;
            // the next three lines fill the ones these tests need.
            var selection = (ResourceDataSelectionViewModel)FormatterServices.GetUninitializedObject(typeof(ResourceDataSelectionViewModel));
            selection.Root = new MenuItem();
            selection.ResourceFileString = string.Empty;
            selection.ResourceFileStringForDuplicacyCheck = string.Empty;
            return selection;
        }

        /// <summary>
        /// Checks the files of the tree (and so their folders) and hands them over as OnOKButtonClick does.
        /// </summary>
        private static void Select(ResourceDataSelectionViewModel selection, MenuItem tree, params string[] paths)
        {
            // Only two levels are walked: the folders under the tree and the files in each; a path
            // that names nothing there ticks nothing.
            foreach (MenuItem folder in tree.Items)
            {
                foreach (MenuItem file in folder.Items.Where(item => paths.Contains(item.FullPath)))
                {
                    file.IsReallyChecked = true;
                    // A folder is ticked whenever one of its files is.
                    folder.IsReallyChecked = true;
                }
            }
            // Item1 is the selection; Item2 is the string the duplicate check uses.
            Tuple<string, string> selected = selection.PrepareString(tree);
            // The two strings go into static fields of ResourceDataSelectionViewModel; the view
            // model that reads is given no other list of files, and the fields outlive this view
            // model.
            ResourceDataSelectionViewModel.ResourceFileStringToCWGVM = selected.Item1;
            ResourceDataSelectionViewModel.ResourceFileStringToCWGVMForDuplicacyCheck = selected.Item2;
        }

        [Fact]
        public void DriveInfoOfAFolderBackedDriveListsItsResourceFilesAsTheTree()
        {
            MenuItem tree = DriveTree(SelectionViewModel());

            // Folders are titled in brackets, ALARM before OPELOG, and within OPELOG the G2O file
            // comes before SYSALM.G2A; PROJECT.GTX, outside any folder, gives no entry.
            Assert.Equal(new[] { "[ALARM]", "[OPELOG]" }, tree.Items.Select(item => item.Title));
            Assert.Equal(new[] { @"A:\ALARM\SYSALM.G2A" }, tree.Items[0].Items.Select(item => item.FullPath));
            Assert.Equal(new[] { @"A:\OPELOG\OPE0001.G2O", @"A:\OPELOG\SYSALM.G2A" }, tree.Items[1].Items.Select(item => item.FullPath));
        }

        [Fact]
        public async Task ReadingTwoSelectedFilesCopiesThemToTheDestination()
        {
            ResourceDataSelectionViewModel selection = SelectionViewModel();
            MenuItem tree = DriveTree(selection);
            // The view model is built with null; the test sets only the destination and the
            // password that the GOT folder holds.
            var cwg = new CommunicateWithGOTViewModel(null) { DestinationFolderPath = destination, DataPassword = "pass1234" };
            Select(selection, tree, @"A:\ALARM\SYSALM.G2A", @"A:\OPELOG\OPE0001.G2O");

            Tuple<string, MessageTypes> result = (await cwg.ReadResourceData());

            Assert.Equal(MessageTypes.Information, result.Item2);
            // The copies land directly in the destination under their own names, without the GOT's
            // folder.
            Assert.Equal("alarm log", File.ReadAllText(Path.Combine(destination, "SYSALM.G2A")));
            Assert.Equal("operation log", File.ReadAllText(Path.Combine(destination, "OPE0001.G2O")));
        }

        [Fact]
        public async Task ReadIsRefusedWithoutSelectionOrDestinationOrWithTwoFilesOfOneName()
        {
            ResourceDataSelectionViewModel selection = SelectionViewModel();
            MenuItem tree = DriveTree(selection);
            var cwg = new CommunicateWithGOTViewModel(null) { DestinationFolderPath = destination, DataPassword = "pass1234" };

            // Before Select, the read answers with the no-selection text.
            Assert.Equal(Text("CWGNoResourceFileSelectedErrMsg"), (await cwg.ReadResourceData()).Item1);

            Select(selection, tree, @"A:\ALARM\SYSALM.G2A", @"A:\OPELOG\SYSALM.G2A");
            // Both files would copy to the one name SYSALM.G2A in the destination; the message
            // names that file.
            Assert.Equal(string.Format(Text("CWGDuplicateResourceFileErrMsg"), "SYSALM.G2A"), (await cwg.ReadResourceData()).Item1);

            // With the duplicate selection still in place, the read reports the missing folder.
            cwg.DestinationFolderPath = Path.Combine(Root, "missing");
            Assert.Equal(Text("CannotFindPath"), (await cwg.ReadResourceData()).Item1);
            // None of the three refused reads copied a file.
            Assert.Empty(Directory.GetFiles(destination));
        }

        [Fact]
        public async Task WrongDataPasswordAndFailedCommunicationTestGiveTheToolsRefusal()
        {
            // A password other than the one in DataPassword.txt.
            var cwg = new CommunicateWithGOTViewModel(null) { DestinationFolderPath = destination, DataPassword = "wrong" };
            ResourceDataSelectionViewModel selection = SelectionViewModel();
            Select(selection, DriveTree(selection), @"A:\ALARM\SYSALM.G2A");

            Tuple<string, MessageTypes> read = (await cwg.ReadResourceData());

            // The tool's refusal comes back as an error carrying its text.
            Assert.Equal(MessageTypes.Error, read.Item2);
            Assert.Contains("data password is incorrect", read.Item1);
            Assert.Empty(Directory.GetFiles(destination));

            // Ethernet to a GOT that has no folder: the setting passes, the test finds no answer and
            // CommunicationConfigurationViewModel shows the tool's text.
            Tuple<string, bool> setting = CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(
                CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand("127.0.0.1", 5015, 30, 2));
            // With the loopback address and port 5015 the setting itself succeeds; only the test
            // fails.
            Assert.Equal(ResponseTypes.Success, CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(setting.Item1).Item2);
            Tuple<string, bool> test = CommonUtilityFunctionsForCWG.CheckIfCommunicationTestIsSuccessful(
                CommonUtilityFunctionsForCWG.ExecuteCommunicationTestCommand(CommonUtilityFunctionsForCWG.BuildCommunicationTestCommand()).Item1);
            Assert.False(test.Item2);
            // RetryTimes 2 gives 3 attempts: the first plus two retries.
            Assert.StartsWith("The GOT (127.0.0.1:5015) did not respond after 3 attempts.", test.Item1);

            // A setting the tool refuses is shown as its information; output it can't read gives
            // no text, so the callers show their generic failure.
            Tuple<string, ResponseTypes> badSetting = CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(
                CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(
                    CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand("127.0.0.1", 80, 30, 2)).Item1);
            // The tool refuses port 80 as a parameter; its text comes back as
            // InformationPresentInResponse.
            Assert.Equal(new Tuple<string, ResponseTypes>("Invalid parameter: /port", ResponseTypes.InformationPresentInResponse), badSetting);
            // Text that the check can't parse yields an empty message and false.
            Assert.Equal(new Tuple<string, bool>(string.Empty, false), CommonUtilityFunctionsForCWG.CheckIfCommunicationTestIsSuccessful("unexpected"));
        }

        [Fact]
        public void FirstStartInstallsCommunicateWithGOTXmlWhichTheSettingsDialogSaves()
        {
            // Plain concatenation: each part must bring its own separators.
            string file = CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.CommunicateWithGOTFile;
            Assert.False(CommonUtilityFunctionsForCWG.CheckCommunicateWithGOTXMLPresence());

            ConfigFileIo.InstallDefaultSettingsFiles();

            // The toolbar opens the dialog only with the file present, and loads it.
            Assert.True(CommonUtilityFunctionsForCWG.CheckCommunicateWithGOTXMLPresence());
            // The installed bytes, kept to compare with the first save.
            byte[] shipped = File.ReadAllBytes(file);
            var settings = SerializerExtensions.Deserialize<Model.Configuration.CommunicateWithGOT>(file);
            // These are the defaults: interface 0 is SerialCommunication and drive index 0 is A.
            Assert.Equal(new object[] { 0, "192.168.3.18", 5015, 30, 1, 0 },
                new object[] { settings.PCSideInterface, settings.GOTIPAddress, settings.PeripheralSWCommunicationPortNo, settings.Timeout, settings.RetryTimes, settings.SourceDriveIndex });

            // CommunicationConfigurationViewModel.OKButtonPressed (its TextBox parameter keeps it
            // from running under Mono) writes the shared settings back to the file.
            settings.Serialize(file);
            // Saving unchanged settings reproduces the installed file byte for byte.
            Assert.Equal(shipped, File.ReadAllBytes(file));
            settings.PCSideInterface = (int)InterfaceOptions.Ethernet;
            settings.GOTIPAddress = "127.0.0.1";
            settings.Serialize(file);
            var saved = SerializerExtensions.Deserialize<Model.Configuration.CommunicateWithGOT>(file);
            Assert.Equal("127.0.0.1", saved.GOTIPAddress);
            Assert.Equal(1, saved.PCSideInterface);
        }
    }
}
