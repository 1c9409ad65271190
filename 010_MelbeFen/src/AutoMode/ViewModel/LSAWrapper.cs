/*
 * Wraps advapi32 calls for Windows accounts. LocalSecurityAuthorityController only declares
 * LogonUser and CloseHandle for callers. In LSAWrapper, SetRight and RemoveRight both go through
 * Change. Change turns the account name into a binary SID, opens the local policy and builds a
 * one-element rights array. It then runs the add or remove call it was given and closes the policy
 * in finally. Check turns any nonzero NTSTATUS into a Win32Exception carrying the matching Win32
 * error code.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Security.Principal;

namespace MelbeFen.AutoMode.ViewModel
{
    /// <summary>
    /// Logon of a Windows account (advapi32 LogonUser) for the folder-access checks of the
    /// auto-mode service account.
    /// </summary>
    public static class LocalSecurityAuthorityController
    {
        /// <summary>
        /// CharSet.Unicode binds the wide-character entry point. SetLastError lets a caller read
        /// Marshal.GetLastWin32Error after a false result.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        public static extern bool LogonUser(string lpszUsername, string lpszDomain, string lpszPassword, int dwLogonType, int dwLogonProvider, ref IntPtr phToken);

        /// <summary>
        /// Closes the token handle that LogonUser returns in phToken.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool CloseHandle(IntPtr handle);
    }

    /// <summary>
    /// Grants and removes an account right (such as SeServiceLogonRight) through the local
    /// security authority.
    /// </summary>
    public static class LSAWrapper
    {
        private const int PolicyCreateAccount = 0x00000010;
        private const int PolicyLookupNames = 0x00000800;

        /// <summary>
        /// Sequential layout mirrors the native object attributes structure. Change sets only
        /// Length and leaves every other field zero.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct LsaObjectAttributes
        {
            public int Length;
            public IntPtr RootDirectory;
            public IntPtr ObjectName;
            public int Attributes;
            public IntPtr SecurityDescriptor;
            public IntPtr SecurityQualityOfService;
        }

        /// <summary>
        /// Length and MaximumLength count bytes, not characters. Buffer is marshalled as a pointer
        /// to the string's UTF-16 characters.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private struct LsaUnicodeString
        {
            public ushort Length;
            public ushort MaximumLength;
            public string Buffer;
        }

        /// <summary>
        /// PreserveSig returns the raw NTSTATUS, in which 0 means success.
        /// </summary>
        [DllImport("advapi32.dll", PreserveSig = true)]
        private static extern uint LsaOpenPolicy(IntPtr systemName, ref LsaObjectAttributes objectAttributes, int desiredAccess, out IntPtr policyHandle);

        [DllImport("advapi32.dll", PreserveSig = true)]
        private static extern uint LsaAddAccountRights(IntPtr policyHandle, byte[] accountSid, LsaUnicodeString[] userRights, int countOfRights);

        /// <summary>
        /// Change passes false for allRights, so only the listed right is removed rather than every
        /// right of the account.
        /// </summary>
        [DllImport("advapi32.dll", PreserveSig = true)]
        private static extern uint LsaRemoveAccountRights(IntPtr policyHandle, byte[] accountSid, bool allRights, LsaUnicodeString[] userRights, int countOfRights);

        [DllImport("advapi32.dll")]
        private static extern uint LsaClose(IntPtr policyHandle);

        [DllImport("advapi32.dll")]
        private static extern int LsaNtStatusToWinError(uint status);

        public static void SetRight(string accountName, string privilegeName)
        {
            Change(accountName, privilegeName, (policy, sid, rights) => LsaAddAccountRights(policy, sid, rights, 1));
        }

        public static void RemoveRight(string accountName, string privilegeName)
        {
            Change(accountName, privilegeName, (policy, sid, rights) => LsaRemoveAccountRights(policy, sid, false, rights, 1));
        }

        private static void Change(string accountName, string privilegeName, Func<IntPtr, byte[], LsaUnicodeString[], uint> change)
        {
            // Translate throws when the name cannot be mapped to an account, before any policy
            // handle is opened.
            var sid = (SecurityIdentifier)new NTAccount(accountName).Translate(typeof(SecurityIdentifier));
            byte[] sidBytes = new byte[sid.BinaryLength];
            sid.GetBinaryForm(sidBytes, 0);

            // Length must hold the structure's own size.
            var attributes = new LsaObjectAttributes { Length = Marshal.SizeOf(typeof(LsaObjectAttributes)) };
            // IntPtr.Zero as the system name targets the local computer. A failure throws here,
            // before the try, so no handle needs closing.
            Check(LsaOpenPolicy(IntPtr.Zero, ref attributes, PolicyCreateAccount | PolicyLookupNames, out IntPtr policy));
            try
            {
                // For SeServiceLogonRight, 19 characters, Length is 38 bytes and MaximumLength is
                // 40, which leaves room for the terminator.
                var rights = new[] { new LsaUnicodeString { Buffer = privilegeName, Length = (ushort)(privilegeName.Length * 2), MaximumLength = (ushort)((privilegeName.Length + 1) * 2) } };
                Check(change(policy, sidBytes, rights));
            }
            finally
            {
                // Closes the policy whether the change succeeded or threw.
                LsaClose(policy);
            }
        }

        private static void Check(uint status)
        {
            if (status != 0)
            {
                throw new Win32Exception(LsaNtStatusToWinError(status));
            }
        }
    }
}
