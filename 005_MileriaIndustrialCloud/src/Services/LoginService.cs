/*
 * Signs the user in through MSAL and returns the account's user name, or an empty string when no
 * token was obtained. It first tries a silent token from the cached accounts, picking the account
 * saved in the settings file. When MSAL requires UI, it falls back to an interactive prompt
 * parented to the application window. A successful result is stored in
 * ApplicationEnvironment.Authentication, which the path services use to recognise the personal
 * folder, and the user ID is written back to the settings file.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Mileria.IndustrialCloud.Entities;
using Mileria.IndustrialCloud.Environments;
using Microsoft.Identity.Client;
using Mileria.IndustrialCloud.Library.Entities;
using Mileria.IndustrialCloud.Library;

namespace Mileria.IndustrialCloud.Services
{
    [ExcludeFromCodeCoverage]
    public static class LoginService
    {
        public static async Task<string> Login()
        {
            // Created by hand and disposed in finally, so the Exiting line is written on every
            // return path.
            var logger = new Logger();

            try
            {
                var userId = string.Empty;
                var scopes = CloudEnvironment.GetInstance().ApiScope;
                AuthenticationResult? authResult = null;

                IPublicClientApplication app = App.PublicClientApp;

                var accounts = await app.GetAccountsAsync().ConfigureAwait(false);
                var currentAccount = accounts.FirstOrDefault();

                bool withoutAccount = false;
                try
                {
                    // When the stored user ID does not match, every cached account and the token
                    // cache file are removed, so the next sign-in starts without a preselected
                    // account.
                    if (!SettingFileEntity.CompareUserId())
                    {
                        logger.WriteLog("User id is not matched", Logger.LogType.Warning);
                        foreach (var account in accounts)
                        {
                            await app.RemoveAsync(account).ConfigureAwait(false);
                        }

                        File.Delete(TokenCacheHelper.CacheFilePath);
                        withoutAccount = true;
                    }
                    else
                    {
                        // With a saved ID, the account whose Username equals it is used; if none
                        // does, currentAccount becomes null.
                        var copiedUserId = SettingFileEntity.ReadUserId(true);
                        if (!string.IsNullOrEmpty(copiedUserId))
                        {
                            currentAccount = accounts.Where(e => e.Username == copiedUserId).FirstOrDefault();
                        }
                    }

                    // get an access token
                    authResult = await app.AcquireTokenSilent(scopes, currentAccount).ExecuteAsync().ConfigureAwait(false);
                }
                catch (MsalUiRequiredException exception)
                {
                    logger.WriteLog($"Silent login failed:{Environment.NewLine}{exception}", Logger.LogType.Warning);

                    //account not exist or user has sign out from other process. expecting expired token.
                    try
                    {
                        // After the cache was cleared, no account hint is passed; otherwise the
                        // current account is offered. SelectAccount always shows the account
                        // picker.
                        if (!withoutAccount)
                        {
                            authResult = await app.AcquireTokenInteractive(scopes)
                            .WithAccount(currentAccount)
                            .WithParentActivityOrWindow(ApplicationEnvironment.GetInstance().Hwnd)
                            .WithPrompt(Prompt.SelectAccount)
                            .ExecuteAsync().ConfigureAwait(false);
                        }
                        else
                        {
                            authResult = await app.AcquireTokenInteractive(scopes)
                            .WithParentActivityOrWindow(ApplicationEnvironment.GetInstance().Hwnd)
                            .WithPrompt(Prompt.SelectAccount)
                            .ExecuteAsync().ConfigureAwait(false);
                        }
                    }
                    catch (MsalException exceptionMsal)
                    {
                        // An interactive failure is only logged; authResult stays null and Login
                        // returns an empty string.
                        string errorResult = $"Error Acquiring Token:{Environment.NewLine}{exceptionMsal}";
                        logger.WriteLog(errorResult, Logger.LogType.Error);
                    }
                }
                catch (Exception exceptionAll)
                {
                    // Catches everything else from the silent path, such as a failed file
                    // deletion, and continues to the null check with no interactive attempt.
                    string errorResult = $"Error Acquiring Token Silently:{Environment.NewLine}{exceptionAll}";
                    logger.WriteLog(errorResult, Logger.LogType.Error);
                }

                if (authResult != null)
                {
                    ApplicationEnvironment.GetInstance().Authentication = authResult;
                    userId = authResult.Account.Username;
                    logger.WriteLog("Login success:" + authResult.Account.Username, Logger.LogType.Information);
                    SettingFileEntity.WriteUserId(userId);
                }
                else
                {
                    logger.WriteLog("authResult is null", Logger.LogType.Error);
                }

                return userId;
            }
            finally
            {
                if(logger != null)
                {
                    logger.Dispose();
                }
            }
        }
    }
}
