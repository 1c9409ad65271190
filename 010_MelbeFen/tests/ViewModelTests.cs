/*
 * Drives the tool's view models through their commands and MVVM Light Messenger messages. A fake
 * dialog service records every message box text and returns a preset Yes/No answer.
 * ViewModelTestBase installs the shipped settings into a per-test folder, loads them into the
 * ToolSettingsData singleton and resets the static login state, so each test starts from the
 * defaults. View models reach each other and the tests only through Messenger.Default. Dispose
 * resets the messenger together with the resource culture and the thread UI culture. Assertions
 * check the resulting static settings, files on disk and the shown messages.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Helper;
using MelbeFen.IOView.ViewModel;
using MelbeFen.LanguageSetting.ViewModel;
using MelbeFen.MainWindow.ViewModel;
using MelbeFen.ProgressBar.ViewModel;
using MelbeFen.StatusView.ViewModel;
using MelbeFen.ToolbarView.ViewModel;
using MelbeFen.UserManagement.ViewModel;
using Model;
using Model.Configuration;
using Model.Progress;
using Utiities;
using Utilities;
using Xunit;
using DtoUsers = Model.UserManager.Dto_s.Users;

namespace MelbeFen.Tests
{
    /// <summary>
    /// Records what the view models show; Yes/No questions get the answer set here.
    /// </summary>
    internal class FakeDialogService : ICustomDialogService
    {
        /// <summary>
        /// Texts of every message box and Yes/No question in the order shown; tests compare the
        /// whole list, which proves both which messages appeared and that no others did.
        /// </summary>
        public List<string> Messages { get; } = new List<string>();
        /// <summary>
        /// Counts CloseDialog calls; 0 after a command means the dialog stayed open.
        /// </summary>
        public int Closed { get; private set; }
        /// <summary>
        /// Answer to every Yes/No question; false by default, so a question is declined unless a
        /// test sets it.
        /// </summary>
        public bool Answer { get; set; }

        public void ShowMessageBox(string message, MessageTypes messageType) => Messages.Add(message);
        public void ShowMessageBoxModal(string message, MessageTypes messageType) => Messages.Add(message);
        public Task<bool> ShowYesNoMsgBox(string message, MessageTypes messageType) => Ask(message);
        /// <summary>
        /// The dialog kinds not recorded here throw NotSupportedException, so a test that reaches
        /// one of them fails.
        /// </summary>
        public Task<MessageBoxResult> ShowOKCancelMessageBox1(string message, MessageTypes messageType) => throw new NotSupportedException();
        public Task<bool> ShowYesNoMessagBox(string message, MessageTypes messageType) => Ask(message);
        public bool? ShowDialog(Type type, params object[] parameters) => throw new NotSupportedException();
        public void CloseDialog() => Closed++;
        public void ShowDialogExt(Type type, params object[] parameters) => throw new NotSupportedException();
        public MessageBoxResult ShowYesNoCancelMessageBox(string message, MessageTypes messageType) => throw new NotSupportedException();
        public MessageBoxResult ShowYesNoCancelMsgBox(string message, MessageTypes messageType) => throw new NotSupportedException();
        /// <summary>
        /// The synchronous variants read Result, which returns at once because Ask hands back an
        /// already completed task.
        /// </summary>
        public bool ShowYesNoMessag(string message, MessageTypes messageType) => Ask(message).Result;
        public bool ShowYesNoMessage(string message, MessageTypes messageType) => Ask(message).Result;
        public MessageBoxResult ShowOkCancelMessageBox(string message, MessageTypes messageType) => throw new NotSupportedException();

        /// <summary>
        /// Records the question before answering, so questions appear in Messages alongside error
        /// texts.
        /// </summary>
        private Task<bool> Ask(string message)
        {
            Messages.Add(message);
            return Task.FromResult(Answer);
        }
    }

    /// <summary>
    /// The shipped settings files installed in a folder of their own and loaded as at start.
    /// </summary>
    public abstract class ViewModelTestBase : SettingsFolderFixture
    {
        /// <summary>
        /// Derived field initializers run before the base constructor, so this captures the culture
        /// before any test changes it.
        /// </summary>
        private readonly CultureInfo originalUICulture = Thread.CurrentThread.CurrentUICulture;
        /// <summary>
        /// Internal because FakeDialogService is internal; a field may not be more visible than its
        /// type.
        /// </summary>
        internal readonly FakeDialogService Dialog = new FakeDialogService();

        /// <summary>
        /// By the time this body runs, the SettingsFolderFixture constructor has already pointed
        /// ProgramDataPath at Root, so the install and the read both use the test's own folder.
        /// </summary>
        protected ViewModelTestBase()
        {
            ConfigFileIo.InstallDefaultSettingsFiles();
            // The loaded ConfigData becomes the singleton the view models read and update; tests
            // check saved settings through it.
            ToolSettingsData.Instance.ConfigData = ConfigFileIo.ReadUserFile();
            // Login state is static, so it is reset here; otherwise a login from an earlier test
            // would change which toolbar buttons are enabled.
            ToolUserSettingData.UserMgt = new UserMgt();
            ToolUserSettingData.LoggedInuserrole = UserGroup.None;
            ToolUserSettingData.LoggedInUsername = string.Empty;
        }

        public override void Dispose()
        {
            // Drops every registration, including those made by view models in their constructors,
            // so messages sent by a later test reach only that test's objects.
            Messenger.Reset();
            // Undoes a culture switch such as the one in LanguageSettingTests before the next test
            // reads resources.
            Properties.Resources.Culture = null;
            Thread.CurrentThread.CurrentUICulture = originalUICulture;
            // Runs last: it restores ProgramDataPath and deletes Root along with everything Folder
            // created under it.
            base.Dispose();
        }

        /// <summary>
        /// Creating a folder that already exists is no error; the folder lies under Root and goes
        /// with it in Dispose.
        /// </summary>
        protected string Folder(string name)
        {
            string path = Path.Combine(Root, name);
            Directory.CreateDirectory(path);
            return path;
        }
    }

    public class LoginTests : ViewModelTestBase
    {
        public LoginTests()
        {
            // Runs after the base constructor, so the users go into the fresh UserMgt; their
            // passwords are stored through GetEncryptedPassword while the logins below pass plain
            // text.
            ToolUserSettingData.UserMgt.EnableUserLogin = true;
            ToolUserSettingData.UserMgt.Users.Add(new Users { UserId = Guid.NewGuid(), UserName = "admin1", Password = CommonUtilityFunctions.GetEncryptedPassword("Admin#123"), UserGroup = "Admin" });
            ToolUserSettingData.UserMgt.Users.Add(new Users { UserId = Guid.NewGuid(), UserName = "op1", Password = CommonUtilityFunctions.GetEncryptedPassword("Oper#1234"), UserGroup = "User" });
        }

        private void Login(string user, string password)
        {
            // A new view model for each attempt; Execute(null) stands for pressing OK.
            var login = new LoginWindowViewModel(Dialog) { UserName = user, Password = password };
            login.OkButtonCommand.Execute(null);
        }

        [Fact]
        public void AGoodPasswordSetsTheRoleAndTheToolbarFollowsIt()
        {
            Login("op1", "Oper#1234");

            Assert.Empty(Dialog.Messages);
            Assert.Equal("op1", ToolUserSettingData.LoggedInUsername);
            Assert.Equal(UserGroup.User, ToolUserSettingData.LoggedInuserrole);
            // The toolbar is built after the User login: preview and communication are enabled,
            // while security, logo, user management, auto mode and language settings are disabled.
            var toolbar = new ToolBarViewModel(new ExplorerModel());
            Assert.True(toolbar.PDFPreviewEnable && toolbar.CommunicateWithGOTEnable);
            Assert.False(toolbar.PDFSecurityEnable || toolbar.LogoSettingEnable || toolbar.UserMgtSettingEnable || toolbar.AutoModeSettingEnable || toolbar.LanguageSwitchingSettingEnable);

            // A later login from the tray: App then sends Token_SetPermission.
            Login("admin1", "Admin#123");
            // The toolbar built for the User role is reused, and its flags are checked only after
            // this permission message; the empty notification is sent with the token as recipient
            // filter.
            Messenger.Default.Send(new NotificationMessage<string>("", string.Empty), "Token_SetPermission");

            Assert.Equal(UserGroup.Admin, ToolUserSettingData.LoggedInuserrole);
            Assert.True(toolbar.PDFSecurityEnable && toolbar.UserMgtSettingEnable && toolbar.AutoModeSettingEnable);
        }

        [Fact]
        public void AWrongPasswordOrUnknownUserIsRefusedAndTheDialogStays()
        {
            // Three refusals: another user's password, an unknown user name and a null password;
            // each must show LoginFailed_ErrMsg once while the static login keeps its reset
            // values.
            Login("op1", "Admin#123");
            Login("nobody", "Oper#1234");
            Login("op1", null);

            Assert.Equal(new[] { Properties.Resources.LoginFailed_ErrMsg, Properties.Resources.LoginFailed_ErrMsg, Properties.Resources.LoginFailed_ErrMsg }, Dialog.Messages);
            Assert.Equal(UserGroup.None, ToolUserSettingData.LoggedInuserrole);
            Assert.Equal(string.Empty, ToolUserSettingData.LoggedInUsername);
            Assert.Equal(0, Dialog.Closed);
        }
    }

    public class InputOutputTests : ViewModelTestBase
    {
        private readonly ExplorerModel explorer = new ExplorerModel();
        private readonly IOViewModel io;
        private readonly List<string> folderMessages = new List<string>();
        private ExplorerModel modelMessage;

        public InputOutputTests()
        {
            // Built with the fake dialog service, so each error text lands in Dialog.Messages.
            io = new IOViewModel(explorer, new ProgressBarModel(), new ProgressBarViewModel(new ProgressBarModel(), null), null, Dialog);
            // The test is the recipient, so Messenger.Reset in Dispose removes this handler; only
            // FolderPath changes are kept, which filters out the FolderPath1 messages the tests
            // send themselves.
            Messenger.Default.Register<PropertyChangedMessage<string>>(this, m => { if (m.PropertyName == "FolderPath") folderMessages.Add(m.NewValue); });
            // Keeps the last ExplorerModel that was broadcast.
            Messenger.Default.Register<ExplorerModel>(this, m => modelMessage = m);
        }

        /// <summary>
        /// Four report files, one for each extension, plus a .txt file that must not be listed; the
        /// G2R file holds one character.
        /// </summary>
        private string InputFolder()
        {
            string folder = Folder("input");
            File.WriteAllText(Path.Combine(folder, "report.G2R"), "r");
            File.WriteAllText(Path.Combine(folder, "log.G2L"), "logging text");
            File.WriteAllText(Path.Combine(folder, "alarm.G2A"), "alarm text");
            File.WriteAllText(Path.Combine(folder, "operation.G2O"), "operation text");
            File.WriteAllText(Path.Combine(folder, "notes.txt"), "not listed");
            return folder;
        }

        [Fact]
        public void TheInputFolderMessageListsTheReportFilesIntoTheExplorer()
        {
            string folder = InputFolder();

            // A PropertyChangedMessage named FolderPath1 selects the input folder, with the folder
            // as its new value.
            Messenger.Default.Send(new PropertyChangedMessage<string>("", folder, "FolderPath1"));

            // Adding a duplicate key to a dictionary throws, so this also shows each file is
            // listed once. Expected: the G2R entry with empty contents and the other three with
            // their text.
            var listed = new Dictionary<string, string>();
            explorer.getOutputDataList().ForEach(d => listed.Add(Path.GetFileName(d.FileName), d.FileContents));
            Assert.Equal(new Dictionary<string, string>
            {
                { "report.G2R", string.Empty },
                { "log.G2L", "logging text" },
                { "alarm.G2A", "alarm text" },
                { "operation.G2O", "operation text" }
            }, listed);
            Assert.All(explorer.getOutputDataList(), d => Assert.Equal(folder, Path.GetDirectoryName(d.FileName)));
            // The explorer republishes the choice once as FolderPath and sends itself; the input
            // path, the output path and the saved input path all become the folder.
            Assert.Equal(new[] { folder }, folderMessages);
            Assert.Same(explorer, modelMessage);
            Assert.Equal(folder, io.InputFolderPath);
            Assert.Equal(folder, io.OutputFolderPath);
            Assert.Equal(folder, ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.InputFolderPath);
        }

        [Fact]
        public void AMissingInputFolderIsRefusedAndTheListStays()
        {
            Messenger.Default.Send(new PropertyChangedMessage<string>("", InputFolder(), "FolderPath1"));
            string missing = Path.Combine(Root, "missing");

            // Enter and lost focus both check the same missing path, yet only one InputPath_ErrMsg
            // is expected.
            io.InputFolderPath = missing;
            io.InputPathEnteredCommand.Execute(null);
            io.InputPathLostFocusCommand.Execute(null);

            Assert.Equal(new[] { string.Format(Properties.Resources.InputPath_ErrMsg, missing) }, Dialog.Messages);
            // The four files from the first folder remain, and no new FolderPath message was sent.
            Assert.Equal(4, explorer.getOutputDataList().Count);
            Assert.Single(folderMessages);
        }

        [Fact]
        public void ConvertStopsAtTheOverwriteQuestionWhenAReportExists()
        {
            string folder = InputFolder();
            Messenger.Default.Send(new PropertyChangedMessage<string>("", folder, "FolderPath1"));
            string report = Path.Combine(folder, "report.G2R");
            explorer.FilterSelectedFiles(report, explorer.getOutputDataList(), folder);
            // Gives the folder the test expects this report's PDF in; an old PDF is placed there
            // to bring up the overwrite question.
            string pdfFolder = CommonUtilityFunctions.GetPDFSavePathBasedOnFileExtension(folder, report);
            Directory.CreateDirectory(pdfFolder);
            File.WriteAllText(Path.Combine(pdfFolder, "report.pdf"), "old");
            // Declines overwriting.
            Dialog.Answer = false;

            // Conversion is started by the Convert message here rather than by ConvertCommand; the
            // only text shown is the overwrite question, and the old file keeps its content.
            Messenger.Default.Send(new PropertyChangedMessage<string>(string.Empty, folder, "Convert"));

            Assert.Equal(new[] { Properties.Resources.PDFOverwrite_InfoMsg }, Dialog.Messages);
            Assert.Equal("old", File.ReadAllText(Path.Combine(pdfFolder, "report.pdf")));
        }

        [Fact]
        public void ConvertRefusesAMissingCustomOutputFolderAndMoreThan100Files()
        {
            string folder = InputFolder();
            Messenger.Default.Send(new PropertyChangedMessage<string>("", folder, "FolderPath1"));
            explorer.FilterSelectedFiles(Path.Combine(folder, "report.G2R"), explorer.getOutputDataList(), folder);
            // Custom output pointing at a missing folder: entering it shows CannotFindPath, and
            // ConvertCommand shows it again.
            io.IsOutputCustom = true;
            io.OutputFolderPath = Path.Combine(Root, "missing");
            io.OutputPathEnteredCommand.Execute(null);

            io.ConvertCommand.Execute(null);

            // Selecting 100 more names, which need not exist, on top of the report gives 101
            // selected files, over the limit.
            for (int i = 0; i < 100; i++)
            {
                explorer.FilterSelectedFiles(Path.Combine(folder, i + ".G2R"), explorer.getOutputDataList(), folder);
            }
            io.ConvertCommand.Execute(null);

            Assert.Equal(new[] { Properties.Resources.CannotFindPath, Properties.Resources.CannotFindPath, Properties.Resources.MaxFileLimit_ErrMsg }, Dialog.Messages);
            // PathType stays Custom but Path stays empty, so the missing folder was never saved.
            Assert.Equal(OutputPathType.Custom, ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.PathType);
            Assert.Equal(string.Empty, ToolSettingsData.Instance.ConfigData.AppSettings.FolderDialogData.OutputFolderPath.Path);
        }

        [Fact]
        public void TheExplorerMessagesSetTheEnabledStates()
        {
            // Each message's new value sets the matching flag: "True" or "true" enables it and
            // "false" disables it, even on the DisableConvert token. EnableRefresh is not sent
            // false, so only convert and configure are checked afterwards.
            Messenger.Default.Send(new PropertyChangedMessage<string>("false", "True", "DisableConvert"));
            Messenger.Default.Send(new PropertyChangedMessage<string>(string.Empty, "true", "EnableRefresh"));
            Messenger.Default.Send(new PropertyChangedMessage<string>("false", "True", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
            Assert.True(io.IsConvertEnabled && io.IsRefreshEnabled && io.IsConfigureEnabled);

            Messenger.Default.Send(new PropertyChangedMessage<string>("false", "false", "DisableConvert"));
            Messenger.Default.Send(new PropertyChangedMessage<string>("false", "false", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
            Assert.False(io.IsConvertEnabled || io.IsConfigureEnabled);
        }
    }

    public class ConvertJobTests : ViewModelTestBase
    {
        [Fact]
        public void ConvertWritesTheSelectedFilesAsPdfsThatThePdfReportListShows()
        {
            string folder = Folder("input");
            // Two small tab-separated reports, one G2R and one G2O, each with a header line, a
            // column line and one row.
            File.WriteAllText(Path.Combine(folder, "daily.G2R"), "G2R\nNO\tVALUE\n1\tDailyRow\n");
            File.WriteAllText(Path.Combine(folder, "ops.G2O"), "GT-DATA G2O\nNO\tACTION\n1\tStartPump\n");
            // The main window's view model without its children: the explorer's icons need WPF.
            var main = (MainWindowViewModel)FormatterServices.GetUninitializedObject(typeof(MainWindowViewModel));
            var explorer = new ExplorerModel();
            var progress = new ProgressBarModel();
            // The status view model is passed to none of the other objects here; its report and
            // error lists fill from messages sent during the conversion.
            var status = new StatusViewModel();
            // One ProgressBarModel is shared by the IOViewModel and the progress bar view model,
            // so the final count can be read from progress.
            var io = new IOViewModel(explorer, progress, new ProgressBarViewModel(progress, main), null, Dialog);
            Messenger.Default.Send(new PropertyChangedMessage<string>("", folder, "FolderPath1"));
            foreach (string name in new[] { "daily.G2R", "ops.G2O" })
            {
                explorer.FilterSelectedFiles(Path.Combine(folder, name), explorer.getOutputDataList(), folder);
            }

            io.ConvertCommand.Execute(null);

            // SpinUntil polls until convert is enabled again, which the test takes as the end of
            // the job; after one minute it returns false and the assert fails.
            Assert.True(SpinWait.SpinUntil(() => io.IsConvertEnabled, TimeSpan.FromMinutes(1)));
            // Each PDF lands in a subfolder of the input folder named after its input's extension.
            string[] reports = { Path.Combine(folder, "G2R", "daily.pdf"), Path.Combine(folder, "G2O", "ops.pdf") };
            Assert.All(reports, report => Assert.True(File.Exists(report)));
            // Newest first.
            Assert.Equal(new[] { reports[1], reports[0] }, status.PDFReportList.Select(line => line.StatusText));
            Assert.Empty(status.ErrorList);
            Assert.Empty(Dialog.Messages);
            // Two files were converted, and the progress value ends at 2.
            Assert.Equal(2, progress.Value);
        }
    }

    public class StatusLogTests : ViewModelTestBase
    {
        [Fact]
        public void TheStatusLogPdfSeparatesTheNumberTimeAndTextOfALine()
        {
            // What App does where the program starts.
            GTReportConverter.GTReportGenerator.SetFontResolvers();
            var status = new StatusViewModel();
            string pdf = Path.Combine(Folder("log"), "status.pdf");

            status.BuildStatusLogPDF(pdf);

            // Exactly one information line is expected; the PDF text must show it as number 1, its
            // log time and its text, separated by single spaces.
            StatusModel line = Assert.Single(status.InformationList);
            Assert.Contains("1 " + line.LogTime + " " + line.StatusText, ReportRunFixture.Text(pdf, null));
        }
    }

    public class LogoSettingsTests : ViewModelTestBase
    {
        [Fact]
        public void OkSavesTheChosenLogo()
        {
            // A real 4×4 PNG in the test folder serves as the chosen logo.
            string logo = Path.Combine(Folder("logos"), "left.png");
            using (var bitmap = new Bitmap(4, 4)) bitmap.Save(logo, ImageFormat.Png);
            var vm = new LogoSettingsViewModel(Dialog) { InsertLogo = true, LeftLogo = true };
            // The OpenLeftLogoFile message carries the path a file dialog would return, for the
            // left position.
            Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(logo), string.Empty), "OpenLeftLogoFile");

            // OK stores the flags and the path in the singleton settings, shows nothing and closes
            // the dialog once.
            vm.OkButtonCommand.Execute(null);

            LogoData saved = ToolSettingsData.Instance.ConfigData.AppSettings.LogoData;
            Assert.True(saved.InsertLogo && saved.LeftLogo && !saved.CenterLogo);
            Assert.Equal(logo, saved.LeftLogoPath);
            Assert.Empty(Dialog.Messages);
            Assert.Equal(1, Dialog.Closed);
        }

        [Fact]
        public void RestoringDefaultsTellsTheViewTheImagesAreGone()
        {
            string logo = Path.Combine(Folder("logos"), "left.png");
            using (var bitmap = new Bitmap(4, 4)) bitmap.Save(logo, ImageFormat.Png);
            var vm = new LogoSettingsViewModel(Dialog) { InsertLogo = true, LeftLogo = true };
            Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(logo), string.Empty), "OpenLeftLogoFile");
            string shown = null;
            // Records what ImageForLeft holds when its change is raised; the test expects an empty
            // string.
            vm.PropertyChanged += (sender, e) => { if (e.PropertyName == "ImageForLeft") shown = vm.ImageForLeft; };
            // Confirms restoring the defaults.
            Dialog.Answer = true;

            vm.DefaultSettingsCommand.Execute(null);

            Assert.Equal(string.Empty, shown);
        }

        [Fact]
        public void OkRefusesALogoWithoutPositionOrAFileThatIsNoImage()
        {
            // First OK: a logo is to be inserted but no position is chosen, which shows
            // ImageSelection.
            var vm = new LogoSettingsViewModel(Dialog) { InsertLogo = true };
            vm.OkButtonCommand.Execute(null);

            string text = Path.Combine(Folder("logos"), "left.png");
            // Text written under a .png name: the extension looks right but the content is no
            // image, and the second OK shows a second message.
            File.WriteAllText(text, "no image");
            vm.LeftLogo = true;
            Messenger.Default.Send(new NotificationMessage<OpenFolderMessage>(new OpenFolderMessage(text), string.Empty), "OpenLeftLogoFile");
            vm.OkButtonCommand.Execute(null);

            Assert.Equal(Properties.Resources.ImageSelection, Dialog.Messages[0]);
            Assert.Equal(2, Dialog.Messages.Count);
            // Neither refused OK changed the stored logo data, which keeps the installed defaults,
            // and the dialog stayed open.
            Assert.False(ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.InsertLogo);
            Assert.Equal(string.Empty, ToolSettingsData.Instance.ConfigData.AppSettings.LogoData.LeftLogoPath);
            Assert.Equal(0, Dialog.Closed);
        }
    }

    public class ChangePasswordTests : ViewModelTestBase
    {
        /// <summary>
        /// One user object shared by every call in a test; its Password field shows whether a
        /// change was written.
        /// </summary>
        private readonly DtoUsers user = new DtoUsers { UserId = Guid.NewGuid(), UserName = "op1", Password = CommonUtilityFunctions.GetEncryptedPassword("Oper#1234"), UserGroup = "User" };

        private ChangePasswordViewModel Change(string oldPassword, string newPassword, string verifyPassword)
        {
            // The target user sits at index 1 behind another user, so the test can check that the
            // second entry is the one changed and that it is the same object, changed in place.
            var users = new ObservableCollection<DtoUsers> { new DtoUsers { UserId = Guid.NewGuid(), UserName = "admin1" }, user };
            return new ChangePasswordViewModel(Dialog, users) { UserName = user.UserName, UserId = user.UserId, OldPassword = oldPassword, NewPassword = newPassword, VerifyPassword = verifyPassword };
        }

        [Fact]
        public void OkChangesThePasswordOfTheUser()
        {
            ChangePasswordViewModel vm = Change("Oper#1234", "Newer#567", "Newer#567");

            vm.OkButtonCommand.Execute(null);

            Assert.Equal("Newer#567", CommonUtilityFunctions.GetDecryptedPassword(user.Password));
            Assert.Same(user, vm.UserMgtUserDto[1]);
            Assert.Equal(1, Dialog.Closed);
        }

        [Fact]
        public void AWrongOldPasswordAWeakOrUnverifiedNewOneIsRefused()
        {
            // Three refusals in order: a wrong old password, a new password of lower-case letters
            // and digits only, and a verification that differs in its last character.
            Change("Wrong#123", "Newer#567", "Newer#567").OkButtonCommand.Execute(null);
            Change("Oper#1234", "newer567", "newer567").OkButtonCommand.Execute(null);
            Change("Oper#1234", "Newer#567", "Newer#568").OkButtonCommand.Execute(null);

            Assert.Equal(new[] { Properties.Resources.OldPasswordWrong_ErrMsg, Properties.Resources.PasswordValidation_ErrMsg, Properties.Resources.PasswordMismatch_ErrMsg }, Dialog.Messages);
            // The password still decrypts to the old value, and the dialog never closed.
            Assert.Equal("Oper#1234", CommonUtilityFunctions.GetDecryptedPassword(user.Password));
            Assert.Equal(0, Dialog.Closed);
        }
    }

    public class LanguageSettingTests : ViewModelTestBase
    {
        [Fact]
        public void OkSwitchesTheCultureTellsTheListsAndSavesTheSetting()
        {
            Tuple<string, string> told = null;
            // The LanguageChanged token carries the chosen language and date-time format as a
            // tuple.
            Messenger.Default.Register<Tuple<string, string>>(this, "LanguageChanged", m => told = m);
            var vm = new LanguageSettingViewModel(Dialog) { SelectedLanguage = "ja-JP", DateTimeFormat = "en-GB" };

            vm.OkButtonCommand.Execute(null);

            // OK sets both the resource culture and the thread's UI culture; resource lookups then
            // return the Japanese text.
            Assert.Equal("ja-JP", Properties.Resources.Culture.Name);
            Assert.Equal("ja-JP", Thread.CurrentThread.CurrentUICulture.Name);
            Assert.Equal("日本語", Properties.Resources.ProjectLanguage_Japanese);
            Assert.Equal(Tuple.Create("ja-JP", "en-GB"), told);
            // Read back from the file rather than the singleton, so this shows that OK also saved
            // the setting to disk.
            Model.Configuration.LanguageSetting saved = ConfigFileIo.ReadUserFile().AppSettings.LanguageSetting;
            Assert.Equal("ja-JP", saved.SelectedLanguage);
            Assert.Equal("en-GB", saved.DateTimeFormat);
            Assert.Equal(1, Dialog.Closed);
        }
    }
}
