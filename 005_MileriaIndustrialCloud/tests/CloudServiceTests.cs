using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using CloudApi;
using Microsoft.Identity.Client;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Properties;
using Mileria.IndustrialCloud.Services;
using Xunit;
using static Mileria.IndustrialCloud.Libraries.IndustrialCloudStorageService;
using static Mileria.IndustrialCloud.Tests.CloudFixture;

namespace Mileria.IndustrialCloud.Tests
{
    /// <summary>
    /// The program's services against the cloud API and sign-in stand-ins, in the order the dialogs
    /// call them. (The dialogs' view models derive from WPF types, which Mono lacks: the tests read the
    /// listings the view models are made from.)
    /// </summary>
    [Collection("cloud")]
    public class CloudServiceTests
    {
        private const string DateFormat = "yyyy-MM-ddTHH:mm:ss.fffffffZ";
        private readonly CloudFixture cloud;

        public CloudServiceTests(CloudFixture cloud)
        {
            this.cloud = cloud;
        }

        [Fact]
        public void TheHostsArgumentsChooseOperationPageLanguageAndTempFolder()
        {
            var environment = ApplicationEnvironment.GetInstance();

            Assert.Equal(Operation.Open, environment.CurrentOperation);
            Assert.Equal(ElviviaType.GXWorks3, environment.ElviviaType);
            Assert.Equal(new IntPtr(0x1A2B), environment.Hwnd);
            Assert.Equal(OpenGuid, environment.CurrentGuid);
            Assert.Equal("Dialog/CloudFileDialog.xaml", OperationService.Uri.OriginalString);
            Assert.Equal("共有", Resources.TenantSharedFolder);
        }

        [Fact]
        public async Task SignIn_ThenTenantsAreListedAndOnlyTheUsersOnesAuthorized()
        {
            Assert.Equal(UserName, cloud.SignedInUser);
            Assert.Equal(UserId.ToString(), ApplicationEnvironment.GetInstance().Authentication.UniqueId);

            var tenants = await GetTenantsAsync();

            Assert.Equal(new[] { "Plant A", "Plant B" }, tenants.Tenants.Select(t => t.TenantName));
            Assert.True(await AuthorizateTenant(TenantA));
            Assert.False(await AuthorizateTenant(TenantB));
        }

        [Fact]
        public async Task FoldersAreBrowsedAndTheirPathsShownWithNames()
        {
            var root = await GetFoldersAsync(TenantA, TenantA.ToString());
            var line = Assert.Single((await GetFoldersAsync(TenantA, TenantA + "/share")).Value);
            var files = await GetFoldersAsync(TenantA, line.PhysicalPath);

            Assert.Equal(new[] { "tenantfolder", "userfolder", "folder" }, root.Value.Select(f => f.ItemType));
            Assert.Equal(TenantA + "/share/Line", line.PhysicalPath);
            Assert.Equal("file", files.Value.Single(f => f.DisplayName == "plan.gx3").ItemType);
            Assert.Equal("Plant A/共有/Line", BlobFolderPathService.ConvertBlobPathToDisplayPath(line.PhysicalPath));
            Assert.Equal("Plant A/個人", BlobFolderPathService.ConvertBlobPathToDisplayPath(TenantA + "/" + UserId));
            Assert.Equal("Plant A/Line 1", BlobFolderPathService.ConvertBlobPathToDisplayPath(TenantA + "/" + ProjectId));
            Assert.Equal(line.PhysicalPath, BlobFolderPathService.ConvertDisplayPathToBlobPath("Plant A/共有/Line"));
        }

        [Fact]
        public async Task OpenDownloadsTheFileIntoTheTempFolderOfTheRun()
        {
            var path = await DownloadFileAsync(TenantA, TenantA + "/share/Line/plan.gx3", FilePathCollection.GetInstance().TempPath);

            Assert.Equal(Path.Combine(Path.GetTempPath(), OpenGuid.ToString(), "plan.gx3"), path);
            Assert.Equal("plan v1", File.ReadAllText(path));
        }

        [Fact]
        public async Task SaveAsOverwritesWithTheListedDate_AndAStaleDateIsAConflict()
        {
            var folder = TenantA + "/" + ProjectId;
            var blob = folder + "/cell.gx3";
            await UploadFileAsync(TenantA, blob, DateTime.UtcNow, cloud.LocalFile("cell.gx3", "first"));
            var listed = (await GetFoldersAsync(TenantA, folder)).Value.Single(f => f.DisplayName == "cell.gx3").ModifiedDate.Value;

            // The overwrite question answered with yes: the upload carries the date of the listed file.
            var saved = await UploadFileAsync(TenantA, blob, listed, cloud.LocalFile("cell.gx3", "second"));
            Assert.Equal("second", File.ReadAllText(cloud.StoredFile(blob)));
            Assert.True(saved > listed);

            // Someone else saves in between; the date of the earlier listing is then stale.
            await Task.Delay(1100);
            await UploadFileAsync(TenantA, blob, saved, cloud.LocalFile("other.gx3", "third"));
            var conflict = await Assert.ThrowsAsync<IndustrialCloudPreconditionFileException>(() => UploadFileAsync(TenantA, blob, saved, cloud.LocalFile("cell.gx3", "fourth")));

            Assert.Equal(IndustrialCloudResult.Conflict, conflict.GetResultCode());
            Assert.Equal("third", File.ReadAllText(cloud.StoredFile(blob)));
        }

        [Fact]
        public async Task SaveUploadsAndHandsBackTheNewDate()
        {
            var blob = TenantA + "/" + UserId + "/save.gx3";
            var first = await UploadFileAsync(TenantA, blob, DateTime.UtcNow, cloud.LocalFile("save.gx3", "a"));

            var result = await SaveService.Save(TenantA, blob, first, cloud.LocalFile("save.gx3", "b"));

            Assert.Equal(IndustrialCloudResult.Success, result);
            var newDate = DateTime.ParseExact(ApplicationEnvironment.GetInstance().OperationResult.OutArgument, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal);
            Assert.Equal((await GetVersionsAsync(TenantA, blob)).Value[0].ModifiedDate, newDate);
            Assert.Equal("b", File.ReadAllText(cloud.StoredFile(blob)));
        }

        [Fact]
        public async Task VersionsAreListedNewestFirstAndAnOldOneOpens()
        {
            var blob = TenantA + "/share/Line/history.gx3";
            var one = await UploadFileAsync(TenantA, blob, DateTime.UtcNow, cloud.LocalFile("history.gx3", "one"));
            var two = await UploadFileAsync(TenantA, blob, one, cloud.LocalFile("history.gx3", "two"));

            var versions = (await GetVersionsAsync(TenantA, blob)).Value;
            Assert.Equal(new[] { two, one }, versions.Select(v => v.ModifiedDate));
            Assert.Equal(UserName, versions[0].ModifiedByUserPrincipalName);

            var path = await DownloadVersionAsync(TenantA, blob, versions[1].ModifiedDate, Path.Combine(cloud.Root, "local", "history (1).gx3"));
            Assert.Equal("one", File.ReadAllText(path));
        }

        [Fact]
        public async Task AmpersandHashPlusAndPercentStayInTheFolderAndFileNames()
        {
            var folder = TenantA + "/share/R&D #1+2%";
            var blob = folder + "/a&b #1+2%.gx3";
            Directory.CreateDirectory(cloud.StoredFile(folder));
            var one = await UploadFileAsync(TenantA, blob, DateTime.UtcNow, cloud.LocalFile("ab.gx3", "one"));
            await UploadFileAsync(TenantA, blob, one, cloud.LocalFile("ab.gx3", "two"));

            Assert.Equal("two", File.ReadAllText(cloud.StoredFile(blob)));
            Assert.Equal(blob, Assert.Single((await GetFoldersAsync(TenantA, folder)).Value).PhysicalPath);
            Assert.Equal("two", File.ReadAllText(await DownloadFileAsync(TenantA, blob, FilePathCollection.GetInstance().TempPath)));
            var versions = (await GetVersionsAsync(TenantA, blob)).Value;
            Assert.Equal(2, versions.Length);
            Assert.Equal("one", File.ReadAllText(await DownloadVersionAsync(TenantA, blob, versions[1].ModifiedDate, Path.Combine(cloud.Root, "local", "ab (1).gx3"))));
        }

        [Fact]
        public async Task ABadFileNameIsRejected()
        {
            Assert.True(Validator.ValidateFileNameString("plan.gx3"));
            Assert.All(new[] { "", "a|b.gx3", "a/b.gx3", "CON.gx3", "plan.gx3." }, name => Assert.False(Validator.ValidateFileNameString(name)));

            var refused = await Assert.ThrowsAsync<IndustrialCloudInvalidNameException>(() => UploadFileAsync(TenantA, TenantA + "/share/CON.gx3", DateTime.UtcNow, cloud.LocalFile("x.gx3", "x")));
            Assert.Equal(IndustrialCloudResult.InvalidName, refused.GetResultCode());
        }

        [Fact]
        public async Task AnExpiredTokenIsAnsweredByOneSignInAndARetry()
        {
            var environment = ApplicationEnvironment.GetInstance();
            var current = environment.Authentication;
            var claims = "{\"oid\":\"" + UserId + "\",\"exp\":" + DateTimeOffset.UtcNow.AddMinutes(-5).ToUnixTimeSeconds() + "}";
            var expired = "e30." + Convert.ToBase64String(Encoding.UTF8.GetBytes(claims)).TrimEnd('=').Replace('+', '-').Replace('/', '_') + ".";
            environment.Authentication = new AuthenticationResult(expired, false, current.UniqueId, DateTimeOffset.UtcNow.AddMinutes(-5), DateTimeOffset.UtcNow.AddMinutes(-5),
                current.TenantId, current.Account, current.IdToken, current.Scopes, Guid.Empty);
            var issued = cloud.SignIn.IssuedTokens;

            var tenants = await GetTenantsAsync();

            Assert.Equal(2, tenants.Tenants.Length);
            Assert.Equal(issued + 1, cloud.SignIn.IssuedTokens);
            Assert.NotEqual(expired, environment.Authentication.AccessToken);
        }

        [Fact]
        public async Task ARetiredApiIsRefused()
        {
            using (var retired = new CloudApiServer(45081, cloud.Root, "2020-01-01T00:00:00Z"))
            {
                retired.Start();
                Settings.Default["CloudDomain"] = retired.BaseAddress;
                try
                {
                    var refused = await Assert.ThrowsAsync<IndustrialCloudDeprecationException>(() => GetTenantsAsync());
                    Assert.Equal(IndustrialCloudResult.DeprecationExpaired, refused.GetResultCode());
                }
                finally
                {
                    Settings.Default["CloudDomain"] = cloud.Cloud.BaseAddress;
                }
            }
        }
    }
}
