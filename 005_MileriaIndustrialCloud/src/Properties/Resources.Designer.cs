namespace Mileria.IndustrialCloud.Properties {
    /// <summary>
    ///   指定された型の、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// 標準のコンストラクターは、メモリを節約できるように空白を宣言します。
        /// </summary>
        internal Resources() {
        }
        
        /// <summary>
        /// このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Mileria.IndustrialCloud.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        /// 厳密に型指定されたこのリソース クラスを使用して、すべての資源検索に対し、現在のスレッドの CurrentUICulture
        /// プロパティをオーバーライドします。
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
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string AccessDenied {
            get {
                return ResourceManager.GetString("AccessDenied", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string AutoLoginMessage {
            get {
                return ResourceManager.GetString("AutoLoginMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string BlobPathNotFound {
            get {
                return ResourceManager.GetString("BlobPathNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ByteText {
            get {
                return ResourceManager.GetString("ByteText", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string CancelButton {
            get {
                return ResourceManager.GetString("CancelButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string CancelConfirmationMessage {
            get {
                return ResourceManager.GetString("CancelConfirmationMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string Conflict {
            get {
                return ResourceManager.GetString("Conflict", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string DescriptionExpired {
            get {
                return ResourceManager.GetString("DescriptionExpired", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string DescriptionExpiredSoon {
            get {
                return ResourceManager.GetString("DescriptionExpiredSoon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string DiffButton {
            get {
                return ResourceManager.GetString("DiffButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string DisconnectCloudMessage {
            get {
                return ResourceManager.GetString("DisconnectCloudMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string DownloadFailed {
            get {
                return ResourceManager.GetString("DownloadFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ExecutionFailed {
            get {
                return ResourceManager.GetString("ExecutionFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string FilePathExcedRange {
            get {
                return ResourceManager.GetString("FilePathExcedRange", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string FilePathExcedRangeAtStartup {
            get {
                return ResourceManager.GetString("FilePathExcedRangeAtStartup", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap folder {
            get {
                object obj = ResourceManager.GetObject("folder", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string FolderLabel {
            get {
                return ResourceManager.GetString("FolderLabel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string Forbidden {
            get {
                return ResourceManager.GetString("Forbidden", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap gt3file {
            get {
                object obj = ResourceManager.GetObject("gt3file", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap gx2file {
            get {
                object obj = ResourceManager.GetObject("gx2file", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap gx3file {
            get {
                object obj = ResourceManager.GetObject("gx3file", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string InternalError {
            get {
                return ResourceManager.GetString("InternalError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string InvalidName {
            get {
                return ResourceManager.GetString("InvalidName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap locked {
            get {
                object obj = ResourceManager.GetObject("locked", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string LockNotificationMessage {
            get {
                return ResourceManager.GetString("LockNotificationMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ElviviaFailed {
            get {
                return ResourceManager.GetString("ElviviaFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string NameFormat {
            get {
                return ResourceManager.GetString("NameFormat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap northarrow {
            get {
                object obj = ResourceManager.GetObject("northarrow", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string NotFound {
            get {
                return ResourceManager.GetString("NotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string NotSupported {
            get {
                return ResourceManager.GetString("NotSupported", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OKButton {
            get {
                return ResourceManager.GetString("OKButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OpenButton {
            get {
                return ResourceManager.GetString("OpenButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OpenInBrowserButton {
            get {
                return ResourceManager.GetString("OpenInBrowserButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OpenTitle {
            get {
                return ResourceManager.GetString("OpenTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OverwriteMessage {
            get {
                return ResourceManager.GetString("OverwriteMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string OverwriteTitle {
            get {
                return ResourceManager.GetString("OverwriteTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string PayloadTooLarge {
            get {
                return ResourceManager.GetString("PayloadTooLarge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap personalfolder {
            get {
                object obj = ResourceManager.GetObject("personalfolder", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string PersonalFolderName {
            get {
                return ResourceManager.GetString("PersonalFolderName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (アイコン) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Icon portal {
            get {
                object obj = ResourceManager.GetObject("portal", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string PreconditionFailed {
            get {
                return ResourceManager.GetString("PreconditionFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ProgressDownloadFileMessage {
            get {
                return ResourceManager.GetString("ProgressDownloadFileMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ProgressGetFileListMessage {
            get {
                return ResourceManager.GetString("ProgressGetFileListMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ProgressUploadFileMessage {
            get {
                return ResourceManager.GetString("ProgressUploadFileMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap refresh {
            get {
                object obj = ResourceManager.GetObject("refresh", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string ReloadButton {
            get {
                return ResourceManager.GetString("ReloadButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string SaveButton {
            get {
                return ResourceManager.GetString("SaveButton", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string SaveTitle {
            get {
                return ResourceManager.GetString("SaveTitle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (アイコン) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Icon storage {
            get {
                object obj = ResourceManager.GetObject("storage", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        /// <summary>
        ///   (Bitmap) に類似しているローカライズされたリソースを検索します。
        /// </summary>
        public static System.Drawing.Bitmap systemfolder {
            get {
                object obj = ResourceManager.GetObject("systemfolder", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TenantSharedFolder {
            get {
                return ResourceManager.GetString("TenantSharedFolder", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string Timeout {
            get {
                return ResourceManager.GetString("Timeout", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string Title {
            get {
                return ResourceManager.GetString("Title", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewFileName {
            get {
                return ResourceManager.GetString("TreeViewFileName", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewLockAutor {
            get {
                return ResourceManager.GetString("TreeViewLockAutor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewLockDate {
            get {
                return ResourceManager.GetString("TreeViewLockDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewModificationAuthor {
            get {
                return ResourceManager.GetString("TreeViewModificationAuthor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewModificationDate {
            get {
                return ResourceManager.GetString("TreeViewModificationDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string TreeViewSize {
            get {
                return ResourceManager.GetString("TreeViewSize", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string Unauthorized {
            get {
                return ResourceManager.GetString("Unauthorized", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string VersionHeader {
            get {
                return ResourceManager.GetString("VersionHeader", resourceCulture);
            }
        }
        
        /// <summary>
        ///   (Name) に類似している ローカライズされた文字列を検索します。
        /// </summary>
        public static string VersionTitle {
            get {
                return ResourceManager.GetString("VersionTitle", resourceCulture);
            }
        }
    }
}
