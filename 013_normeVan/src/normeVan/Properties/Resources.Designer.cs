namespace normeVan.Properties {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        public Resources() {
        }
        
        /// <summary>
        ///   このクラスで使用されるキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("normeVan.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   厳密型リソース検索を使用して、このリソース クラスを使用して現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Cannot find Boot file. に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_ERROR_CANNOT_FINED_BFILE {
            get {
                return ResourceManager.GetString("CFG_ERROR_CANNOT_FINED_BFILE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Can not set Boot file. Boot file information is Null. に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_ERROR_CANNOTSET_B_NOTINFO {
            get {
                return ResourceManager.GetString("CFG_ERROR_CANNOTSET_B_NOTINFO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Fail to save Boot config file. に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_ERROR_SAVE_BOOTCONFIGFILES {
            get {
                return ResourceManager.GetString("CFG_ERROR_SAVE_BOOTCONFIGFILES", resourceCulture);
            }
        }
        
        /// <summary>
        ///   適用 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_APPLY {
            get {
                return ResourceManager.GetString("CFG_LABEL_APPLY", resourceCulture);
            }
        }
        
        /// <summary>
        ///   期待値の設定 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_ETCSETTINGS {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_ETCSETTINGS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   OFF に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOADDEFFILE_OFF {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOADDEFFILE_OFF", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ON に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOADDEFFILE_ON {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOADDEFFILE_ON", resourceCulture);
            }
        }
        
        /// <summary>
        ///   デフォルト ファイル のローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOADDEFFILE_PATH {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOADDEFFILE_PATH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Log に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOG {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Log フォルダ に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOG_OUTPUTDIR_PATH {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOG_OUTPUTDIR_PATH", resourceCulture);
            }
        }
        
        /// <summary>
        ///   OFF に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOG_OUTPUTFILE_OFF {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOG_OUTPUTFILE_OFF", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ON に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOG_OUTPUTFILE_ON {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOG_OUTPUTFILE_ON", resourceCulture);
            }
        }
        
        /// <summary>
        ///   LogLevel に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGLEVEL {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGLEVEL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Debug に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGLEVEL_DEBUG {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGLEVEL_DEBUG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Error に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGLEVEL_ERROR {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGLEVEL_ERROR", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Information に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGLEVEL_INFORMATION {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGLEVEL_INFORMATION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Operation に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGLEVEL_OPERATION {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGLEVEL_OPERATION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   SettingsFile に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_LOGOPTION {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_LOGOPTION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Log 出力設定 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_SETTINGFILE {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_SETTINGFILE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   起動設定 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BOOT_SETTINGS {
            get {
                return ResourceManager.GetString("CFG_LABEL_BOOT_SETTINGS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   OpcDDE実行オプション に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BT_OPT_ACTION_MODE {
            get {
                return ResourceManager.GetString("CFG_LABEL_BT_OPT_ACTION_MODE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   ダイヤログ規制 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BT_OPT_DIALOG {
            get {
                return ResourceManager.GetString("CFG_LABEL_BT_OPT_DIALOG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   サイレント 規制 に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_BT_OPT_SILENT {
            get {
                return ResourceManager.GetString("CFG_LABEL_BT_OPT_SILENT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   終了(&amp;X) に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_CANCEL {
            get {
                return ResourceManager.GetString("CFG_LABEL_CANCEL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   OK に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_LABEL_OK {
            get {
                return ResourceManager.GetString("CFG_LABEL_OK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Save Boot config file に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_MESS_COMP_SAVE_BOOTCONFIGFILE {
            get {
                return ResourceManager.GetString("CFG_MESS_COMP_SAVE_BOOTCONFIGFILE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Log Output Folder に類似しているローカライズされた文字列を検索します。
        /// </summary>
        public static string CFG_MESS_SELECT_OUTPUTLOG_FOLDER {
            get {
                return ResourceManager.GetString("CFG_MESS_SELECT_OUTPUTLOG_FOLDER", resourceCulture);
            }
        }
    }
}
