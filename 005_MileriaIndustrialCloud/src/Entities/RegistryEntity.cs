/*
 * Reads this library's settings from the local-machine registry, under a root chosen by the
 * bitness of Windows. GetResourceGroup and IsLibraryLoggingEnabled read fixed values under one
 * shared key. They fall back to Prd and false when the key or value is missing or the read fails,
 * because every exception is swallowed. GetElviviaPath reads a string value under a key the caller
 * gives and lets registry exceptions escape. All three pass their relative key through
 * CombineRegistryPath, which prefixes the root from GetRegistryRootPath.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Models;
using Microsoft.Win32;

namespace Mileria.IndustrialCloud.Entities
{
    /// <summary>
    /// レジストリ関係
    /// </summary>
    internal static class RegistryEntity
    {
        /// <summary>
        /// 32bit windowsのレジストリ起点
        /// </summary>
        private static readonly string X86Root = "SOFTWARE";

        /// <summary>
        /// 64bit windowsのレジストリ起点
        /// </summary>
        private static readonly string X64Root = $@"SOFTWARE\WOW6432Node";

        /// <summary>
        /// 参照するレジストリキー
        /// </summary>
        private static readonly string Key = @"MELVIRIX\IndustrialCloudLibrary";

        /// <summary>
        /// リソースグループを参照する際のレジストリバリューの名前。
        /// </summary>
        private static readonly string ResourceGroupName = "rg";

        /// <summary>
        /// ログを参照する際のレジストリバリューの名前。
        /// </summary>
        private static readonly string LogName = "log";


        /// <summary>
        /// Elviviaのリソースバンドルの種別を取得する
        /// </summary>
        /// <returns>Elviviaのリソースバンドルの種別</returns>
        internal static ResourceGroup GetResourceGroup()
        {
            // Prd is the result whenever the key is missing, the value is missing or unrecognized,
            // or reading throws.
            var returnValue = ResourceGroup.Prd;
            try
            {
                using (var subKey = Registry.LocalMachine.OpenSubKey(CombineRegistryPath(Key)))
                {
                    if (subKey != null)
                    {
                        // The cast to string throws InvalidCastException for a non-string value
                        // such as a DWORD, and the empty catch turns that into Prd. A missing
                        // value gives null and falls to the default arm. The match is
                        // case-sensitive, so "Dev" gives Prd and only "dev" gives Dev.
                        returnValue = (string)subKey.GetValue(ResourceGroupName) switch
                        {
                            "sbx" => ResourceGroup.Sbx,
                            "tst" => ResourceGroup.Tst,
                            "dev" => ResourceGroup.Dev,
                            "stg" => ResourceGroup.Stg,
                            "evl" => ResourceGroup.Evl,
                            "poc" => ResourceGroup.Poc,
                            "pre" => ResourceGroup.Pre,
                            _ => ResourceGroup.Prd,
                        };
                    }
                }
            }
            catch { }
            return returnValue;
        }

        /// <summary>
        /// ログ記録が有効かどうかをレジストリから判定する。
        /// 0より大きいと有効。0以下または未設定だと無効。
        /// </summary>
        /// <returns>trueで記録する、falseで記録しない。</returns>
        internal static bool IsLibraryLoggingEnabled()
        {
            var returnValue = false;
            try
            {
                using (var subKey = Registry.LocalMachine.OpenSubKey(CombineRegistryPath(Key)))
                {
                    if (subKey != null)
                    {
                        // Only a DWORD value arrives as a boxed int, so a QWORD (long) or a string
                        // such as "1" fails this pattern and leaves logging off. For example,
                        // log=1 gives true, while log=0 or -1 gives false.
                        if (subKey.GetValue(LogName) is int logFlag)
                        {
                            if (logFlag > 0)
                            {
                                returnValue = true;
                            }

                        }
                    }
                }
            }

            catch { }
            return returnValue;
        }


        /// <summary>
        /// OUnRに対して指定されたElviviaのインストールパスをレジストリから取得
        /// </summary>
        /// <param name="elviviaKey">対象のelvivia</param>
        /// <returns>指定したElviviaのインストールディレクトリ</returns>
        internal static string GetElviviaPath(string elviviaKey)
        {
            using (var logger = new Logger("GetElviviaPath"))
            {
                const string value = "File Location";
                // elviviaKey is relative to the root, so the caller's key lands under the same
                // SOFTWARE or WOW6432Node branch as this library's own key. There is no try/catch
                // here, so a registry exception reaches the caller.
                using (var subKey = Registry.LocalMachine.OpenSubKey(CombineRegistryPath(elviviaKey)))
                {
                    if (subKey != null)
                    {
                        if (subKey.GetValue(value) is string returnFolder)
                        {
                            return returnFolder;
                        }

                    }
                    // Reached when the key is absent or the value is missing or not a string, so
                    // callers get an empty string rather than null.
                    return string.Empty;
                }
            }
        }
        /// <summary>
        /// インストールされているWindowsの種類に対し、レジストリ参照のルートとして紐づけるものを取得する。
        /// </summary>
        /// <returns>レジストリのルートパス</returns>
        internal static string GetRegistryRootPath()
        {
            // The choice follows the bitness of Windows, not of the running process, so on 64-bit
            // Windows every lookup here targets the WOW6432Node branch.
            if (Environment.Is64BitOperatingSystem)
            {
                return X64Root;
            }
            return X86Root;
        }

        /// <summary>
        /// 指定したパスに対し、インストールされているWindowsの種類に対し、レジストリ参照のルートパスを連結させたものを取得する
        /// </summary>
        /// <param name="path">パス</param>
        /// <returns>結合後のパス</returns>
        internal static string CombineRegistryPath(string path)
        {
            // Path.Combine joins with a backslash, which matches the registry separator, so
            // "MELVIRIX\IndustrialCloudLibrary" gives
            // "SOFTWARE\WOW6432Node\MELVIRIX\IndustrialCloudLibrary" on 64-bit Windows.
            return Path.Combine(GetRegistryRootPath(), path);
        }
    }
}
