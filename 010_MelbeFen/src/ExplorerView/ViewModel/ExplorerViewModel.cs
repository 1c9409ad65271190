/*
 * Backs a folder listing view and passes toolbar state to other view models through the MVVM Light
 * messenger. A FolderPath message stores SelectedPath and the MoveUp flag. When an ExplorerModel
 * message arrives, GetDirectories lists the folder's files that match four pattern constants and
 * keeps only those found in the model's output data list, unless MoveUp is set. The selection
 * command then fills the model's selected list, totals count and size, and sends enable or disable
 * messages for convert and configure. SelectedPath, MoveUp, the explorer model and the DirInfo
 * collection are the state these steps share.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using Logger;
using Model;
using Model.Configuration;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using MelbeFen.Service;
using Utilities;
using Utiities;
using System.Windows.Controls;

namespace MelbeFen.ExplorerView.ViewModel
{
    #region ExplorerViewModel
    public class ExplorerViewModel : ViewModelBase
    {
        #region Class Variables

        /// <summary>
        /// Raised by RaiseSelectAllEvent when a folder path is set; the subscriber performs the
        /// selection, and the result comes back through OnSelectionChangedCommand.
        /// </summary>
        public event EventHandler SelecatAllEvent;
        /// <summary>
        /// Each instance creates its own dialog service; GetDirectories and Refresh use it for
        /// their warnings.
        /// </summary>
        public readonly ICustomDialogService dialogService = new DialogService();

        /// <summary>
        /// Backing collection for DirInfos. GetDirectories clears and refills this same instance,
        /// so bindings get add and remove notifications rather than a new collection.
        /// </summary>
        private ObservableCollection<DirInformation> DirInfo { get; set; } = new ObservableCollection<DirInformation>();
        /// <summary>
        /// Set only through the ExplorerModel property. GetDirectories dereferences it for every
        /// file when MoveUp is false, and the selection command dereferences it, so it must be set
        /// before either runs.
        /// </summary>
        private ExplorerModel explorerModel = null;
        private string selectedPath = string.Empty;
        private int selectedIndex;
        private ICommand selectionChangedCommand;
        private ICommand contextMenuOpeningCommand;
        /// <summary>
        /// When true, GetDirectories lists every matching file without checking the model's output
        /// data.
        /// </summary>
        private bool _moveUp = false;
        private bool contextMenuEnable = false;
        /// <summary>
        /// Limits the access-denied warning in GetDirectories to one dialog. It is reset to false
        /// by the constructor and on each assignment of ExplorerModel.
        /// </summary>
        private bool suppressmessage = false;
        private string selectedLanguage = string.Empty;
        private string dateTimeFormat = string.Empty;
        /// <summary>
        /// Number of items in the latest selection, rebuilt by the selection command on each
        /// change.
        /// </summary>
        private int selectedFileCount = 0;
        /// <summary>
        /// Sum of the rounded-up kilobyte sizes of the selected files.
        /// </summary>
        private long selectedFileSize = 0;
        private RelayCommand _selectAllCommand;
        private bool _selectAllEnable;

        /// <summary>
        /// Plain property with no change notification. It is written by InputFolderPathChanged and
        /// read by listing, refresh, conversion and selection code.
        /// </summary>
        public string SelectedPath { get => selectedPath; set => selectedPath = value; }
        /// <summary>
        /// True only after the selection command has processed a file item; an empty selection or a
        /// folder entry turns it off.
        /// </summary>
        public bool ContextMenuEnable { get => contextMenuEnable;
            set { contextMenuEnable = value; RaisePropertyChanged("ContextMenuEnable"); }
        }
        /// <summary>
        /// ReceiveMessage sets it true when the model's output list has entries and false when that
        /// list is empty.
        /// </summary>
        public bool SelectAllEnable { get => _selectAllEnable;
            set { _selectAllEnable = value; RaisePropertyChanged("SelectAllEnable"); }
        }
        /// <summary>
        /// Written by InputFolderPathChanged from the OldValue of the FolderPath message.
        /// </summary>
        public bool MoveUp { get => _moveUp; set => _moveUp = value; }
        /// <summary>
        /// Assigning a new collection replaces the instance that GetDirectories and Refresh fill
        /// from then on.
        /// </summary>
        public ObservableCollection<DirInformation> DirInfos { get => DirInfo;
            set { DirInfo = value; RaisePropertyChanged("DirInfos"); }
        }
        public bool IsDirectory { get; private set; }
        /// <summary>
        /// Assigning a model resets the warning flag and lists SelectedPath at once, so
        /// SelectedPath must already hold the folder.
        /// </summary>
        public ExplorerModel ExplorerModel { get => explorerModel;
            set
            {
                explorerModel = value;
                suppressmessage = false;
                GetDirectories(SelectedPath);
            }
        }
        /// <summary>
        /// Raises a change notification so bindings follow the language sent with LanguageChanged.
        /// </summary>
        public string SelectedLanguage
        {
            get => selectedLanguage;
            set
            {
                selectedLanguage = value;
                RaisePropertyChanged("SelectedLanguage");
            }
        }
        public string DateTimeFormat
        {
            get => dateTimeFormat;
            set
            {
                dateTimeFormat = value;
                RaisePropertyChanged("DateTimeFormat");
            }
        }
        /// <summary>
        /// This method is used to set system datetime as Per language selection for directory
        /// </summary>
        /// <param name="dir"></param>
        /// <returns></returns>
        private string DateAsPerLanguageSelection(DirectoryInfo dir)
        {
            // en-US and any unlisted language give day first; ja-JP gives year first. In a custom
            // format, '/' is replaced by the current culture's date separator, so the printed
            // separator can differ from a slash.
            switch (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage)
            {
                case "en-US":
                    return dir.LastWriteTime.ToString("dd/MM/yyyy HH:mm:ss");
                case "ja-JP":
                    return dir.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss");
                default:
                    return dir.LastWriteTime.ToString("dd/MM/yyyy HH:mm:ss");
            }
        }
        /// <summary>
        /// This method is used to set system datetime as Per language selection for files
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        private string DateAsPerLanguageSelection(FileInfo file)
        {
            // Same mapping as the directory overload, applied to the file's last write time.
            switch (ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage)
            {
                case "en-US":
                    return file.LastWriteTime.ToString("dd/MM/yyyy HH:mm:ss");
                case "ja-JP":
                    return file.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss");
                default:
                    return file.LastWriteTime.ToString("dd/MM/yyyy HH:mm:ss");
            }
        }
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="isRegistered">Whether to register for explorer messages</param>
        public ExplorerViewModel(bool isRegistered)
        {
            suppressmessage = false;
            // With isRegistered false, the instance gets no model, folder path, refresh or
            // selection messages and follows only language changes.
            if (isRegistered)
            {
                MessengerInstance.Register<ExplorerModel>(this, (action) => ReceiveMessage(action));

                //We need this message to be called first
                MessengerInstance.Register<PropertyChangedMessage<string>>(this, InputFolderPathChanged);
                // Each handler here receives every string PropertyChangedMessage and acts only on
                // its own PropertyName: DeSelectAll, Refresh or SelectAll.
                MessengerInstance.Register<PropertyChangedMessage<string>>(this, DeSelectAll);
                MessengerInstance.Register<PropertyChangedMessage<string>>(this, RefreshDir);
                MessengerInstance.Register<PropertyChangedMessage<string>>(this, SelectAllFiles);
                
            }
            // Starts from the configured language. The LanguageChanged token message then supplies
            // the language in Item1 and the date format in Item2.
            SelectedLanguage = ToolSettingsData.Instance.ConfigData.AppSettings.LanguageSetting.SelectedLanguage;
            // Reassigning SelectedFileCount to itself raises its change notification, so bound
            // count text is rebuilt in the new language.
            Messenger.Default.Register<Tuple<string,string>>(this, "LanguageChanged", param => { SelectedLanguage = param.Item1; DateTimeFormat = param.Item2; SelectedFileCount = SelectedFileCount; });
        }

        private void SelectAllFiles(PropertyChangedMessage<string> propertyDetails)
        {
            if (propertyDetails.PropertyName == "SelectAll")
            {
                SelectAllItems();
            }
        }

        private void RefreshDir(PropertyChangedMessage<string> propertyDetails)
        {
            if (propertyDetails.PropertyName == "Refresh")
            {
                Refresh();
            }
        }

        private void DeSelectAll(PropertyChangedMessage<string> propertyDetails)
        {
            if (propertyDetails.PropertyName == "DeSelectAll")
            {
                if (SelectedPath != string.Empty)
                {
                    // -1 clears the list's bound selection; with no folder path set, nothing
                    // changes.
                    SelIndex = -1;
                }
            }
        }

        /// <summary>
        /// Method is used to receive the explorer model and update the toolbar state.
        /// </summary>
        /// <param name="action">ExplorerModel</param>
        private void ReceiveMessage(ExplorerModel action)
        {
            // The property setter already resets the warning flag and lists SelectedPath.
            // GetDirectories clears DirInfo only after the directory opens successfully, so the
            // explicit Clear empties the list even when that read fails.
            ExplorerModel = action;
            DirInfo.Clear();
            GetDirectories(SelectedPath);
            // A null output list sends no messages and leaves toolbar states as they were. An
            // empty list disables the toolbar actions.
            if (action.getOutputDataList() != null)
            {
                if (action.getOutputDataList().Count > 0)
                {
                    SelectAllEnable = true;
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "true", "EnableSelectAll"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "true", "EnableDeselectAll"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "true", "EnablePDFPreview"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "true", "EnableRefresh"));
                    // Turns conversion on with "True" in both values; a later message switches it
                    // off again when no item is selected.
                    MessengerInstance.Send(new PropertyChangedMessage<string>("True", "True", "DisableConvert"));

                    if (IsSelectedFileListContainsG2AFile() || IsSelectedFileListContainsG2OFile())
                    {
                        MessengerInstance.Send(new PropertyChangedMessage<string>("false", "True", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                    }

                    // -1 means the list has no selected item, so conversion must not stay enabled
                    // from the previous message.
                    if (SelIndex == -1)
                    {
                        MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", "DisableConvert"));
                    }

                    MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                }
                else
                {
                    SelectAllEnable = false;
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "false", "EnableSelectAll"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "false", "EnableDeselectAll"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "false", "EnablePDFPreview"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, "false", "EnableRefresh"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", "DisableConvert"));
                    MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                }
            }
        }

        /// <summary>
        /// GetDirectories method is used to get all the directories and files present inside the SelectedPath.
        /// </summary>
        /// <param name="filepath">Path of the SelectedPath</param>
        /// <returns></returns>
        private string GetDirectories(string filepath)
        {
            // Returns an empty string on success or the exception message on an I/O or access
            // failure. Callers in this class ignore the value.
            try
            {
                // SelectedPath must not be empty: DirectoryInfo rejects an empty path with an
                // ArgumentException, which is not caught here.
                DirectoryInfo dirInfos = new DirectoryInfo(filepath);
                // The result is discarded. The call makes a missing or unreadable folder fail here
                // with an IOException or UnauthorizedAccessException before DirInfo is cleared.
                dirInfos.GetDirectories();

                // Reloads cached directory attributes unless FileAttributeChanged is set; Refresh
                // clears that flag again.
                if (!ToolSettingsData.Instance.FileAttributeChanged)
                {
                    dirInfos.Refresh();
                }
                DirInfo.Clear();
                // Gathers files for the four pattern constants, in pattern order and then
                // enumeration order. No sorting happens here.
                FileInfo[] files = dirInfos.GetFiles(CommonUtilityData.AllG2RFiles)
                                            .Union(dirInfos.GetFiles(CommonUtilityData.AllG2OFiles))
                                            .Union(dirInfos.GetFiles(CommonUtilityData.AllG2LFiles))
                                            .Union(dirInfos.GetFiles(CommonUtilityData.AllG2AFiles)).ToArray();

                for (int index = 0; index < files.Length; index++)
                {
                    FileInfo file = files[index];
                    // The MoveUp branch adds every file unfiltered. Size is rounded up to whole
                    // kilobytes by GetFileSize.
                    if (MoveUp)
                    {
                        DirInfo.Add(new DirInformation
                        {
                            Name = file.Name,                            
                            DateModified = file.LastWriteTime,
                            Type = file.Extension,
                            Size = (long)GetFileSize(file.Length),
                            Icon = IconUtility.ToImageSource(IconExtractor.GetFolderIcon(file.FullName, false))
                        });
                        continue;
                    }
                    else if (CommonUtilityFunctions.IsLogicalDrive(filepath))
                    {
                        // For a path that IsLogicalDrive accepts, the file name is appended to it
                        // unchanged. The output list entry must match that text exactly, case
                        // included. A null output list hides every file through the ?. operator.
                        if (explorerModel.getOutputDataList()?.Find(i => i.FileName.Equals(filepath + file.Name)) != null)
                        {
                            DirInfo.Add(new DirInformation
                            {
                                Name = file.Name,                                
                                DateModified = file.LastWriteTime,
                                Type = file.Extension,
                                Size = (long)GetFileSize(file.Length),
                                Icon = IconUtility.ToImageSource(IconExtractor.GetFolderIcon(file.FullName, false))
                            });
                        }

                        continue;
                    }
                    else
                    {
                        //Append a trailing backslash if the folder path has none.
                        if (!(filepath.Substring(filepath.Length - 1, 1)).Equals(@"\"))
                        {
                            // The backslash is added to filepath itself, so it is added once and
                            // kept for the rest of the loop. For example, C:\Data with a.txt gives
                            // C:\Data\a.txt.
                            filepath = filepath + @"\";
                        }
                        // Only files whose full path appears in the model's output data list are
                        // shown.
                        if (explorerModel.getOutputDataList()?.Find(i => i.FileName.Equals(filepath + file.Name)) != null)
                        {
                            DirInfo.Add(new DirInformation
                            {
                                Name = file.Name,
                                DateModified = file.LastWriteTime,
                                Type = file.Extension,
                                Size = (long)GetFileSize(file.Length),
                                Icon = IconUtility.ToImageSource(IconExtractor.GetFolderIcon(file.FullName, false))
                            });
                        }

                        continue;
                    }
                }
            }
            catch (IOException ex)
            {
                // I/O failures are logged and reported only through the return value, with no
                // dialog.
                Logger.Logger.Log(ex);
                IsDirectory = false;
                return ex.Message;
            }
            catch (UnauthorizedAccessException ex)
            {
                Logger.Logger.Log(ex);
                // Only the first access-denied failure after a model is assigned shows the
                // warning. Later failures are only logged until ExplorerModel or the constructor
                // resets the flag.
                if (!suppressmessage)
                {
                    suppressmessage = true;
                    dialogService.ShowMessageBoxModal(string.Format(Properties.Resources.InputPath_ErrMsg, SelectedPath), MessageTypes.WARNING);
                }
                IsDirectory = false;
                return ex.Message;
            }

            return string.Empty;
        }

        /// <summary>
        /// This method is used to calculate file size
        /// </summary>
        /// <param name="filelength"></param>
        /// <returns></returns>
        private int GetFileSize(long filelength)
        {
            // Dividing by 1024.0 makes the division floating point before rounding up. 0 bytes
            // gives 0, 1 gives 1, 1024 gives 1 and 1025 gives 2; the result is cast to int.
            return (int)Math.Ceiling(filelength / 1024.0);
        }

        #region RefreshItem

        /// <summary>
        /// RefreshItem command to Refresh FolderBar. 
        /// </summary>
        public ICommand RefreshItem
        {
            get
            {
                // Each read of the property builds a new RelayCommand that calls Refresh.
                return new RelayCommand(() =>
                {
                    Refresh();
                });
            }
        }

        #endregion

        #region Convert

        /// <summary>
        /// Convert command is to convert the selected files. 
        /// </summary>
        public ICommand Convert
        {
            get
            {
                return new RelayCommand(() =>
                {
                    ConvertFile();
                });
            }
        }

        /// <summary>
        /// Method is used to convert a file.
        /// </summary>
        private void ConvertFile()
        {
            // IsFile reflects the last selection change. The message carries only the folder path,
            // as NewValue.
            if (explorerModel.IsFile)
            {
                MessengerInstance.Send(new PropertyChangedMessage<string>(string.Empty, SelectedPath, "Convert"));
            }
        }
        #endregion

        #region SelIndex
        /// <summary>
        /// SelIndex property is binding to selected item inside the FolderListBox.
        /// </summary>
        public int SelIndex
        {
            // Setting -1 clears the bound selection; ReceiveMessage reads it to decide whether
            // conversion stays enabled.
            get { return selectedIndex; }
            set
            {
                selectedIndex = value;
                RaisePropertyChanged("SelIndex");
            }
        }
        #endregion

        #region SelectAll

        /// <summary>
        /// SelectAll command to select all items in FolderBar. 
        /// </summary>
        public ICommand SelectAll
        {
            get
            {
                // Each getter call replaces the stored command with a new one.
                _selectAllCommand = new RelayCommand(() =>
                {
                    SelectAllItems();
                });
                return _selectAllCommand;
            }
        }

        internal void RaiseSelectAllEvent()
        {
            // Does nothing when no folder path is set or nothing has subscribed.
            if (SelectedPath != string.Empty)
            {
                if (SelecatAllEvent == null)
                    return;
                SelecatAllEvent(this, new EventArgs());
            }
        }

        private void SelectAllItems()
        {
            RaiseSelectAllEvent();
        }

        #endregion

        #region Refresh

        private void Refresh()
        {
            if (SelectedPath != string.Empty)
            {
                // Sends the current path under FolderPath1 with OldValue "Refresh". If the folder
                // no longer exists, the listing is emptied right here.
                MessengerInstance.Send(new PropertyChangedMessage<string>("Refresh", SelectedPath, "FolderPath1"));

                if (!Directory.Exists(SelectedPath))
                {
                    DirInfo.Clear();
                }

                // Clearing the flag lets the next GetDirectories call reload cached attributes
                // again.
                ToolSettingsData.Instance.FileAttributeChanged = false;
            }
            else
            {
                // An empty path gets a warning dialog and no refresh message.
                dialogService.ShowMessageBox(Properties.Resources.CannotFindPath, MessageTypes.WARNING);
            }
        }
        #endregion

        #region SelectedFileCount
        /// <summary>
        /// SelectedFileCount property is binding to selected files count inside the Folderbar.
        /// </summary>
        public int SelectedFileCount
        {
            get => selectedFileCount;
            set
            {
                selectedFileCount = value;
                RaisePropertyChanged("SelectedFileCount");
            }
        }
        #endregion

        #region SelectedFileSize
        /// <summary>
        /// SelectedFileSize property is binding to selected files size inside the Folderbar.
        /// </summary>
        public long SelectedFileSize
        {
            get => selectedFileSize;
            set
            {
                selectedFileSize = value;
                RaisePropertyChanged("SelectedFileSize");
            }
        }
        #endregion

        #region OnSelectionChangedCommand

        public ICommand OnSelectionChangedCommand
        {
            get
            {
                if (selectionChangedCommand == null)
                {
                    selectionChangedCommand = new RelayCommand<object>((items) =>
                    {
                        // Size is rebuilt from zero on every change. The model's selected list is
                        // cleared here and refilled by FilterSelectedFiles below; explorerModel
                        // must already be set.
                        SelectedFileSize = 0;
                        if (explorerModel.getOutputDataList() != null)
                        {
                            explorerModel.ClearSelectedList();
                        }

                        // The parameter must be an ObservableCollection<object> holding
                        // DirInformation items. Any other type makes "as" give null, and Cast then
                        // throws ArgumentNullException outside the try block.
                        List<DirInformation> selectedFiles = (items as ObservableCollection<object>).Cast<DirInformation>().ToList();
                        SelectedFileCount = selectedFiles.Count;

                        // An empty selection disables conversion, configuration and the context
                        // menu, then stops.
                        if (selectedFiles.Count == 0)
                        {
                            explorerModel.IsFile = true;
                            ContextMenuEnable = false;
                            MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", "DisableConvert"));
                            MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                            return;
                        }

                        for (int indx = 0; indx < selectedFiles.Count; indx++)
                        {
                            try
                            {
                                // A folder entry anywhere in the selection stops the loop with
                                // IsFile false. Size, selected list and messages keep only what
                                // earlier items added.
                                if (selectedFiles[indx].Type == Properties.Resources.FileFolder)
                                {
                                    explorerModel.IsFile = false;
                                    ContextMenuEnable = false;
                                    return;
                                }
                                else
                                {
                                    explorerModel.IsFile = true;
                                    ContextMenuEnable = true;

                                    // GetFullPath collapses the doubled separator that appears
                                    // when SelectedPath already ends in a backslash, so C:\Data\
                                    // with a.txt gives C:\Data\a.txt.
                                    string outputfile = Path.GetFullPath(SelectedPath + "\\" + selectedFiles[indx].Name);
                                    if (explorerModel.getOutputDataList() != null)
                                    {
                                        explorerModel.FilterSelectedFiles(outputfile, explorerModel.getOutputDataList(), SelectedPath);
                                    }

                                    // Adds the rounded-up kilobyte value from the list, so a
                                    // 1-byte and a 1025-byte file total 3.
                                    SelectedFileSize += selectedFiles[indx].Size;

                                    // Sent once for each selected file, with the same values
                                    // ReceiveMessage uses when files are listed.
                                    MessengerInstance.Send(new PropertyChangedMessage<string>("false", "True", "DisableConvert"));
                                }
                            }
                            catch (Exception ex)
                            {
                                // A failure on any item is logged and ends the command before the
                                // configure-button message is sent.
                                Logger.Logger.Log(ex);
                                return;
                            }
                        }

                        // Tests the model's selected list after filtering: any selected G2A or G2O
                        // file enables configuration; otherwise it is disabled.
                        if (IsSelectedFileListContainsG2AFile() || IsSelectedFileListContainsG2OFile())
                        {
                            MessengerInstance.Send(new PropertyChangedMessage<string>("false", "True", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                        }
                        else
                        {
                            MessengerInstance.Send(new PropertyChangedMessage<string>("false", "false", CommonUtilityData.TokenUpdateConfigureButtonEnabledStatus));
                        }
                    });
                }

                return selectionChangedCommand;
            }
        }
        #endregion

        #region OnContextMenuOpening

        public ICommand OnContextMenuOpening
        {
            get
            {
                if (contextMenuOpeningCommand == null)
                {
                    contextMenuOpeningCommand = new RelayCommand<object>((items) =>
                    {

                    });
                }

                return contextMenuOpeningCommand;
            }
        }

        #endregion

        #region InputFolderPathChanged

        /// <summary>
        /// Other property names are ignored. The new path alone does not relist the folder; that
        /// happens when an ExplorerModel message assigns the model.
        /// </summary>
        private void InputFolderPathChanged(PropertyChangedMessage<string> propertyDetails)
        {
            if (propertyDetails.PropertyName == "FolderPath")
            {
                SelectedPath = propertyDetails.NewValue;
                // An OldValue of "MoveUp" switches GetDirectories to unfiltered listing; any other
                // value restores filtering.
                if (propertyDetails.OldValue == "MoveUp")
                {
                    MoveUp = true;
                    return;
                }
                MoveUp = false;
            }
        }

        #endregion

        #region Explorer action
        /// <summary>
        /// Method is used to traverse to selected path
        /// </summary>
        /// <param name="filepath"></param>
        private void SelectFiles(string filepath)
        {
            try
            {
                DirectoryInfo dir = new DirectoryInfo(filepath);
                DirectoryInfo[] subdirs = dir.GetDirectories();
                dir.Refresh();
                DirInfo.Clear();
                FileInfo[] files = dir.GetFiles(CommonUtilityData.AllG2RFiles)
                                          .Union(dir.GetFiles(CommonUtilityData.AllG2OFiles))
                                          .Union(dir.GetFiles(CommonUtilityData.AllG2LFiles))
                                          .Union(dir.GetFiles(CommonUtilityData.AllG2AFiles)).ToArray();
                foreach (FileInfo file in files)
                {
                    if (!MoveUp)
                    {
                        GTOutputData ob = explorerModel.getOutputDataList().Find(i => i.FileName.Equals(filepath + "\\" + file.Name));
                    }
                }

            }
            catch (IOException ex)
            {
                Logger.Logger.Log(ex);
            }
            catch (UnauthorizedAccessException ex)
            {
                Logger.Logger.Log(ex);                
            }
        }

        #endregion

        #region Functions

        #region IsSelectedFileListContainsG2AFile

        /// <summary>
        /// Returns false when no model is set or its selected list is null or empty. Otherwise it
        /// returns true if any selected file name ends with the G2A key, ignoring case.
        /// </summary>
        private bool IsSelectedFileListContainsG2AFile()
        {
            bool result = false;

            if (explorerModel != null)
            {
                List<GTOutputData> selectedOutputDatas = explorerModel.getSelectedOutputDataList();
                if (selectedOutputDatas != null && selectedOutputDatas.Count > 0)
                {
                    result = Enumerable.Any(selectedOutputDatas, x => x.FileName.EndsWith(CommonUtilityData.G2AKey, StringComparison.OrdinalIgnoreCase));
                }
            }

            return result;
        }

        #endregion

        #region IsSelectedFileListContainsG2OFile

        /// <summary>
        /// Same test as the G2A check, against the G2O key.
        /// </summary>
        private bool IsSelectedFileListContainsG2OFile()
        {
            bool result = false;

            if (explorerModel != null)
            {
                List<GTOutputData> selectedOutputDatas = explorerModel.getSelectedOutputDataList();
                if (selectedOutputDatas != null && selectedOutputDatas.Count > 0)
                {
                    result = Enumerable.Any(selectedOutputDatas, x => x.FileName.EndsWith(CommonUtilityData.G2OKey, StringComparison.OrdinalIgnoreCase));
                }
            }

            return result;
        }
        #endregion

        #endregion
    }
    #endregion
}
