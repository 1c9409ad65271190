using System;

namespace galteTo.Common
{
    /// <summary>
    /// dormeRenUaClient用定義
    /// </summary>
    public class CDefine
    {
        /// <summary>
        /// logレベル：指定なし
        /// </summary>
        public const int MN_LOGLEVEL_NONE = 0x00;  
        /// <summary>
        /// logレベル：情報
        /// </summary>
        public const int MN_LOGLEVEL_INFO = 0x01;  
        /// <summary>
        /// logレベル：動作
        /// </summary>
        public const int MN_LOGLEVEL_OPRTN = 0x02;
        /// <summary>
        /// logレベル：エラー
        /// </summary>
        public const int MN_LOGLEVEL_ERROR = 0x04;  
        /// <summary>
        /// logレベル：デバッグ
        /// </summary>
        public const int MN_LOGLEVEL_DEBUG = 0x08;
        /// <summary>
        /// logレベル：デバッグ2
        /// </summary>
        public const int MN_LOGLEVEL_DEBUG2 = 0x10;
        /// <summary>
        /// logレベル：情報
        /// </summary>
        public const string MN_LOGLEVEL_ST_INFO = "INFORMATION";  
        /// <summary>
        /// logレベル：動作
        /// </summary>
        public const string MN_LOGLEVEL_ST_OPRTN = "OPERATION";
        /// <summary>
        /// logレベル：エラー
        /// </summary>
        public const string MN_LOGLEVEL_ST_ERROR = "ERROR";  
        /// <summary>
        /// logレベル：デバッグ
        /// </summary>
        public const string MN_LOGLEVEL_ST_DEBUG = "DEBUG";
        /// <summary>
        /// logレベル：デバッグ2
        /// </summary>
        public const string MN_LOGLEVEL_ST_DEBUG2 = "DEBUG2";


        /// <summary>
        /// BTパス名
        /// </summary>
        /// 
        public const String MN_BT_CFGNAME = "ClnDdeBtCfgInfo.xml";

        /// <summary>
        /// 環境変数名:パス
        /// </summary>
        public const String MN_MNOPCUACLN_ENV = "MNOPCUACLIENT";

        /// <summary>
        /// ブートストラップDDE用コンフィグ名
        /// </summary>
        public const String MN_CLN_DDE_BTSTRAP_CFGNAME= "mnOPCDDEBoot.cfg";


        /// <summary>
        /// ブートストラッププログラム名
        /// </summary>
        public const String MN_OPCUA_DDEBOOTPROGNAME = "mnOPCDDEBoot.exe";
        /// <summary>
        /// クライアント実行プログラム名
        /// </summary>
        public const String MN_OPCUA_CLNDDEROGNAME = "galteTo.exe";
    }
}
