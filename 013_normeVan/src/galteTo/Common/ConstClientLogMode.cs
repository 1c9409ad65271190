using System;

namespace galteTo.Common
{
    /// <summary>
    /// galteTo.exe の -logLevel ビット (hXX)
    /// </summary>
    public enum ConstClientLogMode
    {
        /// <summary>
        /// logレベル：情報
        /// </summary>
        LOG_MODE_I = CDefine.MN_LOGLEVEL_INFO,
        /// <summary>
        /// logレベル：動作
        /// </summary>
        LOG_MODE_P = CDefine.MN_LOGLEVEL_OPRTN,
        /// <summary>
        /// logレベル：エラー
        /// </summary>
        LOG_MODE_E = CDefine.MN_LOGLEVEL_ERROR,
        /// <summary>
        /// logレベル：デバッグ
        /// </summary>
        LOG_MODE_D = CDefine.MN_LOGLEVEL_DEBUG,
    }
}
