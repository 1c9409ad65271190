/*
 * Maps the current operation to the relative URI of the page that handles it.
 */
using System;
using System.Collections.Generic;
using Mileria.IndustrialCloud.Environments;


namespace Mileria.IndustrialCloud.Services
{
    public static class OperationService
    {
        /// <summary>
        /// 指定されたオペレーションに対した相対パスのURIを返します。
        /// </summary>
        public static Uri Uri => new Uri(UriMap[ApplicationEnvironment.GetInstance().CurrentOperation], UriKind.Relative);
        
         /// <summary>
         /// Open and SaveAs share one dialog page; reading Uri for an operation missing from this
         /// map throws KeyNotFoundException. Each read of Uri builds a new Uri.
         /// </summary>
         private static readonly Dictionary<Operation, string> UriMap = new Dictionary<Operation, string>
            {
                {Operation.Login,   "Dialog/LoginDialog.xaml"},
                {Operation.Open,    "Dialog/CloudFileDialog.xaml"},
                {Operation.SaveAs,  "Dialog/CloudFileDialog.xaml"},
                {Operation.Save,    "Dialog/CloudProgress.xaml"},
                {Operation.Version, "Dialog/CloudVersionDialog.xaml"}
            };
    }
}
