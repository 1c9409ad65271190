using System;
using System.Linq;
using System.Threading;
using System.Windows;
using Microsoft.Identity.Client;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Library.Entities;
using Mileria.IndustrialCloud.Services;
using Settings = Mileria.IndustrialCloud.Properties.Settings;

namespace Mileria.IndustrialCloud
{
    /// <summary>
    /// The start of the program. The host tool runs it once per operation:
    /// IndustrialCloudLibraryCore.exe locale toolType hostWindowHandle operation [operation arguments]
    /// for example "ja-jp gxworks3 1A2B Open 9b1d…". It shows the page of the operation, writes the
    /// result text to standard output (OperationResult.WritePipe) and exits with the result code.
    /// </summary>
    public static class App
    {
        private static IPublicClientApplication publicClientApp;

        /// <summary>
        /// The sign-in client of this run, built on first use for the client and tenant of the
        /// resource group; the SignInAuthority setting replaces the tenant's sign-in address.
        /// </summary>
        public static IPublicClientApplication PublicClientApp
        {
            get
            {
                if (publicClientApp == null)
                {
                    var environment = CloudEnvironment.GetInstance();
                    var builder = PublicClientApplicationBuilder.Create(environment.ClientId).WithDefaultRedirectUri();
                    builder = string.IsNullOrEmpty(Settings.Default.SignInAuthority)
                        ? builder.WithAuthority(AzureCloudInstance.AzurePublic, environment.TenantId)
                        : builder.WithAuthority(Settings.Default.SignInAuthority, false).WithInstanceDiscovery(false);
                    publicClientApp = builder.Build();
                    TokenCacheHelper.EnableSerialization(publicClientApp.UserTokenCache);
                }

                return publicClientApp;
            }
        }

        [STAThread]
        public static int Main(string[] args)
        {
            try
            {
                Start(args);
            }
            catch (Exception)
            {
                return (int)IndustrialCloudResult.Uninitialized;
            }

            var application = new Application { StartupUri = OperationService.Uri };
            application.Run();
            return (int)ApplicationEnvironment.GetInstance().OperationResult.Result;
        }

        /// <summary>
        /// Records the host's arguments in ApplicationEnvironment and chooses the language of the
        /// texts. An Open run keeps its downloads in the temp folder named by the host's GUID.
        /// </summary>
        internal static void Start(string[] args)
        {
            var environment = ApplicationEnvironment.GetInstance();
            environment.SetLocale(args[0]);
            environment.SetElviviaType(args[1]);
            environment.SetHwnd(args[2]);
            environment.SetOperation(args[3]);
            environment.SetOperationArgs(args.Skip(4).ToArray());

            Properties.Resources.Culture = environment.CultureInfo;
            Thread.CurrentThread.CurrentUICulture = environment.CultureInfo;
            environment.CurrentGuid = environment.CurrentOperation == Operation.Open ? OpenService.GetGuid() : Guid.NewGuid();
        }
    }
}
