/*
 * Stores a user ID and a last-access value in the CLOUD section of an INI file through the Win32
 * profile-string functions. There are two files: the main settings file, and a copy whose path
 * FilePathCollection builds from the calling window's handle string. The user ID is written to
 * both, and CompareUserId reports whether both files still hold the same non-empty ID; the
 * last-access value lives only in the main file. Writes to the main file are serialized across
 * processes by a named mutex, while reads and writes of the copy take no lock. Failures are
 * swallowed, so callers see an empty string or a skipped write instead of an exception.
 */
using Mileria.IndustrialCloud.Environments;
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

namespace Mileria.IndustrialCloud.Entities
{
    /// <summary>
    /// 設定ファイル関係
    /// </summary>
    internal static class SettingFileEntity
    {
        /// <summary>
        /// 設定ファイルのセクションの文字列
        /// </summary>
        private static readonly string SectionName = "CLOUD";

        /// <summary>
        /// 設定ファイルのArrayJson_KVのキーの文字列
        /// </summary>
        private static readonly string UserKey = "USERID";

        /// <summary>
        /// 設定ファイルのArrayJson_KVのキーの文字列
        /// </summary>
        private static readonly string LastAccessKey = "LASTACCESS";

        /// <summary>
        /// Mutex名の設定
        /// </summary>
        private static readonly string MutexName = "IndustrialCloudLibrarySetting";

        /// <summary>
        /// ガイドへのURLが収まる文字数の最大値
        /// </summary>
        private static readonly int UrlMaxLength = 4096;

        /// <summary>
        /// 書き込み処理
        /// </summary>
        /// <param name="section"></param>
        /// <param name="key"></param>
        /// <param name="val"></param>
        /// <param name="filePath"></param>
        /// <returns></returns>
        [DllImport("kernel32")]
        private static extern long WritePrivateProfileString(string section, string key, string val, string filePath);

        /// <summary>
        /// 読み込み処理
        /// </summary>
        /// <param name="section"></param>
        /// <param name="key"></param>
        /// <param name="def"></param>
        /// <param name="retVal"></param>
        /// <param name="size"></param>
        /// <param name="filePath"></param>
        /// <returns></returns>
        [DllImport("kernel32")]
        private static extern int GetPrivateProfileString(string section, string key, string def, StringBuilder retVal, int size, string filePath);

        /// <summary>
        /// ユーザーIDの取得
        /// </summary>
        /// <returns>ユーザーID</returns>
        internal static string ReadUserId(bool fromCopy = false)
        {
            using (new Logger("ReadUserId"))
            {
                // fromCopy selects the per-window copy instead of the main file.
                return Read(UserKey, fromCopy);
            }

        }

        /// <summary>
        /// ユーザーIDの書き込み
        /// </summary>
        /// <param name="userId"></param>
        internal static void WriteUserId(string userId)
        {
            using (var logger = new Logger("WriteUserId"))
            {
                // The main file is written first, under the mutex, then the copy without it. If
                // the first write fails, its exception is caught inside Write and the copy is
                // still written.
                Write(UserKey, userId);
                Write(UserKey, userId, true);
            }
        }

        /// <summary>
        /// 最終アクセスの書き込み
        /// </summary>
        /// <param name="lastAccess"></param>
        internal static void WriteLastAccess(string lastAccess)
        {
            using (var logger = new Logger("WriteLastAccess"))
            {
                Write(LastAccessKey, lastAccess);
            }
        }

        /// <summary>
        /// Userの確認
        /// </summary>
        /// <returns></returns>
        internal static bool CompareUserId()
        {
            using (var logger = new Logger("CompareUserId"))
            {
                var userId = Read(UserKey);
                var userIdCopy = Read(UserKey, true);

                // An empty value on either side counts as a mismatch, so two empty or missing IDs
                // never compare equal. For example, "u1" and "u1" give true, "u1" and "u2" give
                // false, and "u1" and "" give false.
                if (string.IsNullOrEmpty(userId) || string.IsNullOrEmpty(userIdCopy))
                {
                    return false;
                }

                // This is an ordinal, case-sensitive comparison.
                return userId == userIdCopy;
            }
        }

        /// <summary>
        /// 最終アクセスの読み込み
        /// </summary>
        internal static string ReadLastAccess()
        {
            using (var logger = new Logger("ReadLastAccess"))
            {
                return Read(LastAccessKey);
            }

        }

        /// <summary>
        /// 書き込み処理の呼び出し
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        private static void Write(string key, string value, bool toCopy = false)
        {
            using (var logger = new Logger("Write"))
            {
                Mutex? mutex = null;
                try
                {
                    if (toCopy == false)
                    {
                        mutex = new Mutex(false, MutexName);
                        // WaitOne blocks with no timeout until no other holder of the same-named
                        // mutex, in this or another process, owns it.
                        mutex.WaitOne();
                        _ = WritePrivateProfileString(SectionName, key, value, FilePathCollection.GetInstance().SettingFilePath);
                    }
                    else
                    {
                        // The copy path carries the calling window's handle string, so each window
                        // writes its own file and no mutex is taken.
                        _ = WritePrivateProfileString(SectionName, key, value, FilePathCollection.GetInstance().CopiedSettingFilePath);
                    }
                }
                catch (Exception)
                {
                    // Any exception abandons the write silently, and the finally block still runs
                    // before the method returns.
                    return;
                }
                finally
                {
                    // mutex stays null for copy writes and when construction throws, so release
                    // runs only on the branch that created it.
                    if (mutex != null)
                    {
                        mutex.ReleaseMutex();
                        mutex.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// 読み込み処理の呼び出し
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        private static string Read(string key, bool fromCopy = false)
        {
            using (var logger = new Logger("Read"))
            {
                // GetPrivateProfileString truncates a value longer than the buffer, so at most
                // 4095 characters plus the terminator come back.
                var returnValue = new StringBuilder(UrlMaxLength);
                try
                {
                    if (fromCopy == false)
                    {
                        // The default argument is empty, so a missing section, key or file yields
                        // an empty string.
                        _ = GetPrivateProfileString(SectionName, key, string.Empty, returnValue, UrlMaxLength, FilePathCollection.GetInstance().SettingFilePath);
                    }
                    else
                    {
                        _ = GetPrivateProfileString(SectionName, key, string.Empty, returnValue, UrlMaxLength, FilePathCollection.GetInstance().CopiedSettingFilePath);
                    }
                }
                catch
                {
                    // Any failure to call the native function also gives an empty string, the same
                    // result as a missing key, so callers cannot tell the two apart.
                    return string.Empty;
                }

                return returnValue.ToString();
            }
        }
    }
}
