/*
 * Application-wide constants: bit-flag log levels with their text names, plus the fixed file,
 * environment and program names the application uses.
 */
namespace galteTo.Common
{
    public class CDefine
    {

        #region アプリケーション内で使用する定数定義
        /// <summary>
        /// Each level is one bit (0x1, 0x2, 0x4, 0x8, 0x10), so levels can be OR-ed into a mask,
        /// e.g. INFO | ERROR = 0x5, and NONE is the empty mask.
        /// </summary>
        public const int MN_LOGLEVEL_NONE = 0x0;
        public const int MN_LOGLEVEL_INFO = 0x1;
        public const int MN_LOGLEVEL_OPRTN = 0x2;
        public const int MN_LOGLEVEL_ERROR = 0x4;
        public const int MN_LOGLEVEL_DEBUG = 0x8;
        public const int MN_LOGLEVEL_DEBUG2 = 0x10;

        /// <summary>
        /// Text names for the numeric levels above; DEBUG2 goes with 0x10.
        /// </summary>
        public const string MN_LOGLEVEL_ST_INFO = "INFORMATION";
        public const string MN_LOGLEVEL_ST_OPRTN = "OPERATION";
        public const string MN_LOGLEVEL_ST_ERROR = "ERROR";
        public const string MN_LOGLEVEL_ST_DEBUG = "DEBUG";
        public const string MN_LOGLEVEL_ST_DEBUG2 = "DEBUG2";

        public const string MN_BT_CFGNAME = @"ClnDdeBtCfgInfo.xml";
        public const string MN_MNOPCUACLN_ENV = @"MNOPCUACLIENT";
        public const string MN_CLN_DDE_BTSTRAP_CFGNAME = @"mnOPCDDEBoot.cfg";

        public const string MN_OPCUA_DDEBOOTPROGNAME = @"mnOPCDDEBoot.exe";
        public const string MN_OPCUA_CLNDDEROGNAME = @"galteTo.exe";

        #endregion
    }
}
