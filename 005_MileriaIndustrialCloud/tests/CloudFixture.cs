using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using CloudApi;
using Mileria.IndustrialCloud.Properties;
using Mileria.IndustrialCloud.Services;
using SignIn;
using Xunit;

namespace Mileria.IndustrialCloud.Tests
{
    /// <summary>
    /// The cloud API and sign-in stand-ins over a fresh folder, the program started as the host
    /// starts it (Open), and one sign-in through the program's LoginService.
    /// </summary>
    public sealed class CloudFixture : IDisposable
    {
        public static readonly Guid TenantA = new Guid("6f1e9a52-3c1d-4b7e-9a55-0d2f3c4b5a61");
        public static readonly Guid TenantB = new Guid("0b8d7c6e-5f4a-4392-8e1d-2c3b4a596877");
        public static readonly Guid ProjectId = new Guid("a1b2c3d4-e5f6-4711-8899-aabbccddeeff");
        public static readonly Guid UserId = new Guid("5d4c3b2a-1908-4f7e-8d6c-5b4a39281706");
        public static readonly Guid OpenGuid = new Guid("9b1d2e3f-4a5b-4c6d-8e7f-a0b1c2d3e4f5");
        public const string UserName = "taro.yamada@plant.example";

        public CloudFixture()
        {
            Root = Path.Combine(Path.GetTempPath(), "icloud-tests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(Root, TenantA.ToString(), "share", "Line"));
            File.WriteAllText(Path.Combine(Root, TenantA.ToString(), "share", "Line", "plan.gx3"), "plan v1");
            File.WriteAllText(Path.Combine(Root, "tenants.json"),
                "{\"tenants\":[{\"tenantId\":\"" + TenantA + "\",\"tenantName\":\"Plant A\",\"users\":[\"" + UserId + "\"],"
                + "\"projects\":[{\"projectId\":\"" + ProjectId + "\",\"projectName\":\"Line 1\"}]},"
                + "{\"tenantId\":\"" + TenantB + "\",\"tenantName\":\"Plant B\",\"users\":[]}]}");

            Cloud = new CloudApiServer(FreePort(), Root);
            Cloud.Start();
            SignIn = new SignInServer(FreePort(), new SignInUser(UserName, UserId.ToString(), "Taro", "Yamada"));
            SignIn.Start();

            // The program's settings point it at the stand-ins; the browser stand-in comes first on PATH.
            Settings.Default["CloudDomain"] = Cloud.BaseAddress;
            Settings.Default["SignInAuthority"] = SignIn.BaseAddress + "/" + TenantA;
            Environment.SetEnvironmentVariable("PATH", FindBrowserFolder() + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));

            App.Start(new[] { "ja-jp", "gxworks3", "1A2B", "Open", OpenGuid.ToString() });
            SignedInUser = LoginService.Login().GetAwaiter().GetResult();
        }

        public string Root { get; }

        public CloudApiServer Cloud { get; }

        public SignInServer SignIn { get; }

        public string SignedInUser { get; }

        public string StoredFile(string blobPath)
        {
            return Path.Combine(Root, blobPath.Replace('/', Path.DirectorySeparatorChar));
        }

        public string LocalFile(string name, string content)
        {
            var path = Path.Combine(Root, "local", name);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, content);
            return path;
        }

        public void Dispose()
        {
            Cloud.Dispose();
            SignIn.Dispose();
            Directory.Delete(Root, true);
        }

        private static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        private static string FindBrowserFolder()
        {
            for (var folder = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); folder != null; folder = folder.Parent)
            {
                var browser = Path.Combine(folder.FullName, "stubs", "SignIn", "browser");
                if (Directory.Exists(browser))
                {
                    return browser;
                }
            }

            throw new DirectoryNotFoundException("stubs/SignIn/browser");
        }
    }

    [CollectionDefinition("cloud")]
    public sealed class CloudCollection : ICollectionFixture<CloudFixture>
    {
    }
}
