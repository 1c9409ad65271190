/*
 * Holds, as one process-wide instance, the arguments handed over by the calling Elvivia software
 * and the state built up while an operation runs. Most Set methods check input against fixed
 * tables and silently ignore unknown values, so the defaults (en-us, NotSpecified) remain. SetHwnd
 * instead throws on text it cannot parse. FilePathCollection reads HwndString and CurrentGuid for
 * file and folder names, so those must be set before such paths are used. TenantId is recomputed
 * from BlobFolderPath by BlobFilePathService on every read.
 */
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;
using Microsoft.Identity.Client;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace Mileria.IndustrialCloud.Environments
{
    /// <summary>
    /// 動作環境を保持
    /// Elviviaから渡される引数はここに記録
    /// </summary>
    internal class ApplicationEnvironment
    {
        /// <summary>
        /// 文化情報
        /// </summary>
        internal CultureInfo CultureInfo { get; private set; } = new CultureInfo("en-us");

        /// <summary>
        /// 起動元ソフト種別
        /// </summary>
        internal ElviviaType ElviviaType { get; private set; } = ElviviaType.NotSpecified;

        /// <summary>
        /// 起動元ソフト種別文字列
        /// </summary>
        internal string ElviviaTypeString { get; private set; } = string.Empty;

        /// <summary>
        /// 起動元画面の識別コード
        /// </summary>
        internal IntPtr Hwnd { get; private set; } = IntPtr.Zero;

        /// <summary>
        /// 起動元画面の識別コード文字列
        /// </summary>
        internal string HwndString { get; private set; } = string.Empty;

        /// <summary>
        /// 実行中の動作を示す文字列
        /// </summary>
        internal Operation CurrentOperation { get; private set; } = Operation.NotSpecified;

        /// <summary>
        /// 実行中の動作の引数文字列
        /// </summary>
        internal List<string> OperationArgs { get; private set; } = new List<string>();

        /// <summary>
        /// 動作実行結果
        /// </summary>
        internal OperationResult OperationResult { get; set; } = new OperationResult();

        /// <summary>
        /// アプリケーションごとの固有なid
        /// また、見比べ時の一時ファイルの格納先フォルダ名としても使用される
        /// </summary>
        internal Guid CurrentGuid { get; set; } = Guid.Empty;

        /// <summary>
        /// Blobのフォルダまでのパス。
        /// "tenant/owner/project"を末項に持つパス。バックスラッシュ。
        /// </summary>
        internal string BlobFolderPath { get; set; } = string.Empty;

        /// <summary>
        /// Blobファイルまでのパス。
        /// BlobFolderPathを含む。
        /// </summary>
        internal string BlobFilePath { get; set; } = string.Empty;

        /// <summary>
        /// テナントID
        /// </summary>
        internal Guid TenantId { get { return BlobFilePathService.GetTenantId(BlobFolderPath); } }

        /// <summary>
        /// 認証情報
        /// </summary>
        internal AuthenticationResult Authentication { get; set; }

        /// <summary>
        /// 対応Elvivia種類とElviviaType対応辞書
        /// </summary>
        private static readonly Dictionary<string, ElviviaType> TypeMap = new Dictionary<string, ElviviaType>
            {
                {"gtworks3", ElviviaType.GTWorks3 },
                {"gxworks2", ElviviaType.GXWorks2 },
                {"gxworks3", ElviviaType.GXWorks3 },
            };

        /// <summary>
        /// 対応Elvivia動作とOperationMap対応辞書
        /// </summary>
        private static readonly Dictionary<string, Operation> OperationMap = new Dictionary<string, Operation>
            {
                {"Login", Operation.Login },
                {"Open", Operation.Open },
                {"Save", Operation.Save},
                {"SaveAs", Operation.SaveAs},
                {"Version", Operation.Version},
            };

        /// <summary>
        /// 対応するロケール
        /// </summary>
        private static readonly string[] SupportLocale = new string[] { "ja-jp", "en-us", "zh-cn" };

        /// <summary>
        /// シングルトンなApplicationEnvironementのインスタンス
        /// </summary>
        private static ApplicationEnvironment instance = null;

        ///<summary>
        ///シングルトンなApplicationEnvironementのインスタンス呼び出し
        /// </summary>
        /// <returns>Applicationenvironementのインスタンス</returns>
        internal static ApplicationEnvironment GetInstance()
        {
            // Created on the first call with no lock taken. Every later call returns the same
            // object, so values set once persist for the rest of the process.
            if (instance == null)
            {
                instance = new ApplicationEnvironment();
            }

            return instance;
        }

        /// <summary>
        /// プライベートコンストラクタ
        /// </summary>
        private ApplicationEnvironment() { }

        /// <summary>
        /// 文化情報設定処理
        /// </summary>
        /// <param name="locale"></param>
        internal void SetLocale(string locale)
        {
            // Contains on the string array compares ordinally, so only the exact lower-case forms
            // match. "ja-jp" switches the culture, while "ja-JP" or "fr-fr" leaves it unchanged.
            if (SupportLocale.Contains(locale))
            {
                CultureInfo = new CultureInfo(locale);
            }
        }

        /// <summary>
        /// Elvivia種類が定義通りかを確認。定義通りなら値を設定する。
        /// </summary>
        /// <param name="elviviaTypeString"></param>
        internal void SetElviviaType(string elviviaTypeString)
        {
            // The dictionary uses the default case-sensitive comparer, so "GXWorks3" is ignored
            // and both properties keep their previous values.
            if (TypeMap.TryGetValue(elviviaTypeString, out var value))
            {
                ElviviaType = value;
                ElviviaTypeString = elviviaTypeString;
            }
        }

        /// <summary>
        ///  Hwnd文字列をIntPtr型へ変換し文字列として格納もしておく
        /// </summary>
        /// <param name="v"></param>
        internal void SetHwnd(string v)
        {
            // The text is parsed as hexadecimal, so "1A2B" gives 6699, and eight digits such as
            // "FFFFFFFF" wrap to -1. Non-hex text throws FormatException and more than eight
            // digits throws OverflowException, in both cases before either property changes.
            // HwndString keeps the caller's original text because file names are built from it.
            Hwnd = new IntPtr(Convert.ToInt32(v, 16));
            HwndString = v;
        }

        /// <summary>
        /// 文字列操作がサポートされているかを確認し、サポートしていれば値を設定する。
        /// </summary>
        /// <param name="v"></param>
        internal void SetOperation(string v)
        {
            // The lookup is case-sensitive, and an unknown name leaves CurrentOperation as it was.
            if (OperationMap.TryGetValue(v, out var value))
            {
                CurrentOperation = value;
            }
        }

        /// <summary>
        /// 動作の引数のListに文字列を追加
        /// </summary>
        /// <param name="v"></param>
        internal void SetOperationArgs(string[] v)
        {
            // Appends rather than replaces, so calling this twice keeps the arguments of both
            // calls in order.
            OperationArgs.AddRange(v);
        }
    }
}
