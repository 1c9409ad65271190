/*
 * Tests the start-up path of the tool against real files and direct calls. Settings files are
 * installed into a fresh temporary folder, then loaded, changed, saved and compared byte for byte.
 * The header/footer text rules, the logo check and the single-instance guard are called directly.
 * SettingsFolderFixture points the static CommonUtilityData.ProgramDataPath at its own folder for
 * the life of one test instance. xUnit builds a new instance for each test and calls Dispose after
 * it, so the path is put back and the folder removed between tests. The logo tests keep a
 * temporary folder of their own.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.Serialization;
using MelbeFen.Helper;
using Model.Configuration;
using Utiities;
using Utilities;
using Xunit;

namespace MelbeFen.Tests
{
    /// <summary>
    /// A folder of the test's own as the tool's settings folder (CommonUtilityData.ProgramDataPath),
    /// put back and deleted afterwards.
    /// </summary>
    public abstract class SettingsFolderFixture : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so the real path is captured here
        /// before the constructor replaces it; Dispose writes it back.
        /// </summary>
        private readonly string originalProgramDataPath = CommonUtilityData.ProgramDataPath;
        /// <summary>
        /// A GUID in "N" format is 32 hex digits without hyphens, which gives each test instance a
        /// folder name of its own under the temp path; nothing here creates the folder, hence the
        /// existence check in Dispose.
        /// </summary>
        protected readonly string Root = Path.Combine(Path.GetTempPath(), "MelbeFenTests_" + Guid.NewGuid().ToString("N"));

        protected SettingsFolderFixture()
        {
            // The trailing separator is needed because SettingsFile builds paths by plain string
            // concatenation, not Path.Combine.
            CommonUtilityData.ProgramDataPath = Root + Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// Virtual so a derived fixture can clear its own state first and then call this to restore
        /// the path and delete the folder.
        /// </summary>
        public virtual void Dispose()
        {
            CommonUtilityData.ProgramDataPath = originalProgramDataPath;
            // A test that never installs settings leaves no folder behind; the recursive delete
            // removes the installed subfolders and files.
            if (Directory.Exists(Root))
            {
                Directory.Delete(Root, true);
            }
        }
    }

    /// <summary>
    /// The settings files App.OnStartup requires: put in place at first start, loaded and saved.
    /// </summary>
    public class SettingsFileTests : SettingsFolderFixture
    {
        /// <summary>
        /// Joins ProgramDataPath (Root plus a separator), UserSettingFolderPath and the file name
        /// as they stand.
        /// </summary>
        private string SettingsFile(string name) => CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + name;

        [Fact]
        public void FirstStartInstallsTheThreeFilesWhichLoadAndSaveBackUnchanged()
        {
            // The bytes are read right after installing and before any load, so the later
            // comparison shows that loading and saving reproduce the installed files exactly, not
            // merely equivalent content.
            ConfigFileIo.InstallDefaultSettingsFiles();

            byte[] userData = File.ReadAllBytes(SettingsFile(CommonUtilityData.UserDataFile));
            byte[] autoMode = File.ReadAllBytes(SettingsFile(CommonUtilityData.AutoModeSettingFile));
            byte[] userManagement = File.ReadAllBytes(SettingsFile(CommonUtilityData.UserManagementFile));

            ConfigData configData = ConfigFileIo.ReadUserFile();
            AutoModeConfig autoModeConfig = AutoModeSettingFileIO.ReadUserFile();
            // The user management file has no IO helper here, so it is read with the generic
            // Deserialize and written back with Serialize below.
            Model.UserManagement users = SerializerExtensions.Deserialize<Model.UserManagement>(SettingsFile(CommonUtilityData.UserManagementFile));

            // What the start reads next: language, auto mode switch and login switch.
            Assert.Equal(string.Empty, configData.AppSettings.LanguageSetting.SelectedLanguage);
            Assert.False(autoModeConfig.AutoModeSettings.AutoModeEnable);
            Assert.True(autoModeConfig.IsCurrentlyInManualMode);
            Assert.False(users.EnableUserLogin);
            Assert.Empty(users.Users);

            // Each file is saved without changes; any difference in encoding, element order or
            // formatting would break the byte comparisons that follow.
            ConfigFileIo.UpdateUserFile(configData);
            AutoModeSettingFileIO.UpdateAutoConfigFile(autoModeConfig);
            users.Serialize(SettingsFile(CommonUtilityData.UserManagementFile));

            Assert.Equal(userData, File.ReadAllBytes(SettingsFile(CommonUtilityData.UserDataFile)));
            Assert.Equal(autoMode, File.ReadAllBytes(SettingsFile(CommonUtilityData.AutoModeSettingFile)));
            Assert.Equal(userManagement, File.ReadAllBytes(SettingsFile(CommonUtilityData.UserManagementFile)));
        }

        [Fact]
        public void ChangedSettingsSurviveSavingAndALaterStart()
        {
            ConfigFileIo.InstallDefaultSettingsFiles();
            ConfigData configData = ConfigFileIo.ReadUserFile();
            configData.AppSettings.LanguageSetting.SelectedLanguage = "ja-JP";
            configData.AppSettings.HeaderData.LeftHeaderData = "左ヘッダー";
            ConfigFileIo.UpdateUserFile(configData);

            // A second install, as at a later start, must leave the existing user data file alone;
            // the reread values show it was not reset to defaults.
            ConfigFileIo.InstallDefaultSettingsFiles();

            ConfigData reread = ConfigFileIo.ReadUserFile();
            Assert.Equal("ja-JP", reread.AppSettings.LanguageSetting.SelectedLanguage);
            Assert.Equal("左ヘッダー", reread.AppSettings.HeaderData.LeftHeaderData);
        }

        [Fact]
        public void MalformedUserDataFileThrowsTheExceptionTheStartHandles()
        {
            ConfigFileIo.InstallDefaultSettingsFiles();
            // Truncated XML with unclosed elements replaces the installed file.
            File.WriteAllText(SettingsFile(CommonUtilityData.UserDataFile), "<ConfigData><AppSettings>");

            // ThrowsAny also accepts subclasses of SerializationException.
            Assert.ThrowsAny<SerializationException>(() => ConfigFileIo.ReadUserFile());
        }
    }

    /// <summary>
    /// The header/footer rules App.validateHeaderFooterSettings and the header/footer dialog apply.
    /// </summary>
    public class HeaderFooterValidationTests
    {
        [Fact]
        public void TextIsLimitedTo200BytesCountingJapaneseAsTwo()
        {
            // Worked numbers: 200 ASCII characters are 200 bytes and pass, 201 fail; 100 copies of
            // a Japanese character count 2 bytes each, 200 in all, and pass, and one more ASCII
            // letter makes 201 and fails.
            Assert.True(Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(new string('a', 200)));
            Assert.False(Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(new string('a', 201)));
            Assert.True(Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(new string('日', 100)));
            Assert.False(Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(new string('日', 100) + "a"));
        }

        [Fact]
        public void TextIsLimitedToFiveLines()
        {
            // Five CRLF-separated lines pass and six fail; the text with bare LF breaks and a
            // trailing break is expected to fail as well.
            Assert.True(Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines("1\r\n2\r\n3\r\n4\r\n5"));
            Assert.False(Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines("1\r\n2\r\n3\r\n4\r\n5\r\n6"));
            Assert.False(Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines("1\n2\n3\n4\n5\n"));
            // The int extension checks a line count already known: 5 reaches the limit, 4 does
            // not.
            Assert.True(5.IsGreaterThanOrEqualTo5Lines());
            Assert.False(4.IsGreaterThanOrEqualTo5Lines());
        }

        [Fact]
        public void EachLineIsLimitedTo40BytesWithoutItsLineBreak()
        {
            string fullLine = new string('a', 40);
            // Two lines of 40 ASCII bytes pass, so the CRLF between them is not counted; 41 bytes
            // in the second line fail even though the first is short. 20 hiragana are 40 bytes and
            // pass, 21 are 42 and fail.
            Assert.True(Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(fullLine + "\r\n" + fullLine));
            Assert.False(Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars("short\r\n" + fullLine + "a"));
            Assert.True(Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(new string('あ', 20)));
            Assert.False(Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(new string('あ', 21)));
        }

        [Fact]
        public void OnlyCharactersOfTheCodePageAndLineBreaksAreValid()
        {
            // Kanji, ASCII letters, digits, slash and CRLF pass; a tab, a character outside the
            // Basic Multilingual Plane, and the text with ü and € each fail.
            Assert.True(Helper.HeaderFooterSettings.IsValidText("Plant A 第1工場\r\n2024/01/01"));
            Assert.False(Helper.HeaderFooterSettings.IsValidText("tab\there"));
            Assert.False(Helper.HeaderFooterSettings.IsValidText("emoji \U0001F600"));
            Assert.False(Helper.HeaderFooterSettings.IsValidText("Müller 5 €"));
        }
    }

    /// <summary>
    /// The logo check of the start (1 means the logo position fails).
    /// </summary>
    public class LogoCheckTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "MelbeFenLogo_" + Guid.NewGuid().ToString("N"));

        public LogoCheckTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Writes a real 4×4 PNG whatever the name, so the extension and the file content can be
        /// varied separately.
        /// </summary>
        private string Image(string name)
        {
            string path = Path.Combine(folder, name);
            using (var bitmap = new Bitmap(4, 4))
            {
                bitmap.Save(path, ImageFormat.Png);
            }
            return path;
        }

        [Fact]
        public void AnImageWithAnImageExtensionPasses()
        {
            // The upper-case extension passes, so the extension comparison is expected to ignore
            // case; 0 means the check passed.
            string path = Image("logo.PNG");
            Assert.Equal(0, CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(path), path));
        }

        [Fact]
        public void WrongExtensionMissingFileOrNoImageFail()
        {
            // Four failing cases: PNG content behind a .txt extension, a path that does not exist,
            // text behind a .jpg extension, and an empty extension with an empty path; each must
            // give 1.
            string image = Image("logo.gif.txt");
            string missing = Path.Combine(folder, "missing.png");
            string notAnImage = Path.Combine(folder, "text.jpg");
            File.WriteAllText(notAnImage, "not an image");

            Assert.Equal(1, CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(image), image));
            Assert.Equal(1, CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(missing), missing));
            Assert.Equal(1, CommonUtilityFunctions.IsLogoExtentionCorrect(Path.GetExtension(notAnImage), notAnImage));
            Assert.Equal(1, CommonUtilityFunctions.IsLogoExtentionCorrect(string.Empty, string.Empty));
        }
    }

    public class SingleInstanceTests
    {
        [Fact]
        public void ASecondInstanceFindsTheMutexTaken()
        {
            // Both handles stay held while the asserts run, so the second Take in the same process
            // must report that it did not create the mutex; the using blocks dispose both at the
            // end of the test.
            using (var first = SingleInstance.Take(out bool firstCreated))
            using (var second = SingleInstance.Take(out bool secondCreated))
            {
                Assert.True(firstCreated);
                Assert.False(secondCreated);
            }
        }
    }
}
