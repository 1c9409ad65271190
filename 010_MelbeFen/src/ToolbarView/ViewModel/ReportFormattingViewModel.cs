/*
 * Backs a dialog where the user picks which columns a report includes for each of three report
 * file types, and whether resource file info is included. The constructor loads the saved choices
 * from ToolSettingsData into three Column collections, one per type. ColumnList exposes the
 * collection for the selected type as new ColumnViewModel wrappers that write through to the
 * shared Column objects. Changing SelFileType first snapshots the list of the type being left;
 * Select All and Deselect All edit the current list and re-raise ColumnList. OK writes all three
 * lists and the settings back to the configuration and closes the dialog, while restoring
 * defaults, after a yes/no confirmation, includes every column and reselects the system alarm
 * type.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interactivity;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.Properties;
using Logger;
using Model;
using Model.Configuration;
using Utilities;

namespace MelbeFen.ToolbarView.ViewModel
{
    /// <summary>
    /// Holds one Column collection per report file type; the selected type decides which collection
    /// ColumnList and the Select All and Deselect All commands act on.
    /// </summary>
    public class ReportFormattingViewModel : ViewModelBase
    {
        private ICustomDialogService dialogService;
        /// <summary>
        /// Each list is filled in the constructor in a fixed column order, and is replaced by a
        /// copy of itself when the selected file type changes away from it (see
        /// UpdateColumnSelectionList).
        /// </summary>
        private ObservableCollection<Column> _g2ASystemAlarmColumnList;
        private ObservableCollection<Column> _g2AUserAlarmColumnList;
        private ObservableCollection<Column> _g2OFileColumnList;

        /// <summary>
        /// Raising ColumnList makes bound views read the property again, which builds new
        /// ColumnViewModel wrappers over the current type's columns.
        /// </summary>
        internal void updatelits()
        {
            RaisePropertyChanged("ColumnList");
        }

        private Dictionary<string, string> _fileTypes;
        private ReportFormattingFileTypes _selFileType;
        private List<ColumnData> ColumnDataList = new List<ColumnData>(); 
        private List<Column> SelectedItemList = new List<Column>();
        private ICommand selectionChangedCommand;
        private RelayCommand _defaultsettingsCommand;
        private RelayCommand _okCommand;
        private RelayCommand _selectAllCommand;
        private RelayCommand _deselectAllCommand;
        private ColumnViewModel selectedColumn;

        public ColumnViewModel SelectedColumn
        {
            get
            {
                return selectedColumn;
            }
            set
            {
                selectedColumn = value;
            }
        }
        /// <summary>
        /// Plain auto-property, so assigning it raises no change notification; UpdateAllProperties
        /// raises one by hand after resetting it.
        /// </summary>
        public bool IncludeResourceFileInfo { get; set; }

        /// <summary>
        /// Keys are the same strings used as ColumnData.FileType in the saved settings and as the
        /// ReportFormattingFileTypes member names; values are display texts from Resources.
        /// </summary>
        public Dictionary<string,string> FileTypes
        {
            get { return _fileTypes; } 
        }

        public ReportFormattingFileTypes SelFileType
        {
            get
            {
                return _selFileType;
            }
            set
            {
                // Runs before the new value is stored because it reads ColumnList, which must
                // still resolve to the type being left. Both notifications are raised even when
                // the value does not change.
                UpdateColumnSelectionList();
                _selFileType = value;
                RaisePropertyChanged("SelFileType");
                RaisePropertyChanged("ColumnList");
            }
        }

        public RelayCommand DefaultSettingsCommand
        {
            get
            {
                // Each get builds a new command; the false argument is MvvmLight's
                // keepTargetAlive, so the command keeps only a weak reference to its action.
                _defaultsettingsCommand = new RelayCommand(() => RestoreDefault(), false);
                return _defaultsettingsCommand;
            }
        }

        public RelayCommand OkButtonCommand //By Using RelayCommand
        {
            get
            {
                // Same pattern as DefaultSettingsCommand: a fresh command per get, bound to OnOK.
                _okCommand = new RelayCommand(OnOK, false);
                return _okCommand;
            }
        }
        public RelayCommand SelectAllCommand //By Using RelayCommand
        {
            get
            {
                _selectAllCommand = new RelayCommand(() => SelectAllColumns(), false);
                return _selectAllCommand;
            }
        }

        public RelayCommand DeselectAllCommand //By Using RelayCommand
        {
            get
            {
                _deselectAllCommand = new RelayCommand(() => DeselectAllColumns(), false);
                return _deselectAllCommand;
            }
        }

        public ICommand OnSelectionChangedCommand //By using ICommand
        {
            get
            {
                // Created on the first get and reused afterwards; the setter does not replace it.
                if (selectionChangedCommand == null)
                {
                    selectionChangedCommand = new RelayCommand<object>((items) =>
                    {
                    });
                }

                return selectionChangedCommand;
            }
            set
            {

            }
        }

        /// <summary>
        /// Wraps without copying: each ColumnViewModel refers to the same Column object as the
        /// stored list, so edits made through a wrapper change that list.
        /// </summary>
        private ObservableCollection<ColumnViewModel> GetColumnList(ObservableCollection<Column> list)
        {
            var _tempColumnList = new ObservableCollection<ColumnViewModel>();
            foreach (Column column in list)
            {
                _tempColumnList.Add(new ColumnViewModel(column));
            }
            return _tempColumnList;
        }


        /// <summary>
        /// Builds a new collection on every get, so adding, removing or clearing items of the
        /// returned collection leaves the stored lists as they are; only changes to a column's
        /// Include or Name reach them. For any other type, including None, it returns null.
        /// </summary>
        public ObservableCollection<ColumnViewModel> ColumnList
        {
            get
            {
                ObservableCollection<ColumnViewModel> _columnList = null;
                if (_selFileType == ReportFormattingFileTypes.G2ASystemAlarm)
                {
                    _columnList = GetColumnList(_g2ASystemAlarmColumnList);
                }
                else if (_selFileType == ReportFormattingFileTypes.G2AUserAlarm)
                {
                    _columnList = GetColumnList(_g2AUserAlarmColumnList);
                }
                else if (_selFileType == ReportFormattingFileTypes.G2O)
                {
                    _columnList = GetColumnList(_g2OFileColumnList);
                }

                return _columnList;
            }
        }

        private ObservableCollection<Column> _columnList = new ObservableCollection<Column>();

        public ReportFormattingViewModel(ICustomDialogService dialogService) : base()
        {
            // Sends a status notification on the TokenUpdateInfoStatus channel as soon as the view
            // model is created.
            Messenger.Default.Send<NotificationMessage<string>>(new NotificationMessage<string>(Resources.ReportFormattingSelected, string.Empty), CommonUtilityData.TokenUpdateInfoStatus);
            this.dialogService = dialogService;
            _g2ASystemAlarmColumnList = new ObservableCollection<Column>();
            _g2AUserAlarmColumnList = new ObservableCollection<Column>();
            _g2OFileColumnList = new ObservableCollection<Column>();

            _fileTypes = GetFileTypes();

            IncludeResourceFileInfo = ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.IncludeResourceFileInfo;
            // Assigned to the field, bypassing the SelFileType setter, so no snapshot of the
            // still-empty lists is taken and no notifications are raised before the lists are
            // filled.
            _selFileType = ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.SelectedFileType;

            FillG2ASystemAlarmColumnList();
            FillG2AUserAlarmColumnList();
            FillG2OColumnList();
        }

        /// <summary>
        /// Replaces the stored list of the selected type with fresh Column objects holding the same
        /// names and Include values. For example, with G2O selected and DATE unchecked,
        /// _g2OFileColumnList becomes 18 new Columns with DATE still false. Wrappers built earlier
        /// keep pointing at the old Column objects. Nothing happens when no known type is selected.
        /// </summary>
        private void UpdateColumnSelectionList()
        {
            if (_selFileType == ReportFormattingFileTypes.G2ASystemAlarm)
            {
                _g2ASystemAlarmColumnList = getUpdatedColumnList(new ObservableCollection<ColumnViewModel>(ColumnList));
                return;
            }
            if (_selFileType == ReportFormattingFileTypes.G2AUserAlarm)
            {
                _g2AUserAlarmColumnList = getUpdatedColumnList(new ObservableCollection<ColumnViewModel>(ColumnList));
                return;
            }
            if (_selFileType == ReportFormattingFileTypes.G2O)
            {
                _g2OFileColumnList = getUpdatedColumnList(new ObservableCollection<ColumnViewModel>(ColumnList));
                return;
            }
        }

        /// <summary>
        /// Copies each wrapper's Name and Include into a new Column, so the result shares no
        /// objects with the wrappers or the list they wrapped.
        /// </summary>
        private ObservableCollection<Column> getUpdatedColumnList(ObservableCollection<ColumnViewModel> observableCollection)
        {
            var _tempColumnList = new ObservableCollection<Column>();
            foreach (ColumnViewModel columnViewModel in observableCollection)
            {
                _tempColumnList.Add(new Column(columnViewModel.Name, columnViewModel.Include));
            }
            return _tempColumnList;
        }

        /// <summary>
        /// The saved entry for the type is matched case-insensitively and may be null. ERROR_NO is
        /// always added as included, whatever the settings say; the other 13 columns take their
        /// saved state through GetStatus, in the order they are shown.
        /// </summary>
        private void FillG2ASystemAlarmColumnList()
        {
            var _tempColumnList = ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.FirstOrDefault(x => x.FileType.Equals("G2ASystemAlarm", StringComparison.OrdinalIgnoreCase));
            _g2ASystemAlarmColumnList.Add(new Column("ERROR_NO", true));
            _g2ASystemAlarmColumnList.Add(new Column("COMMENT", GetStatus(_tempColumnList, "COMMENT")));
            _g2ASystemAlarmColumnList.Add(new Column("STATUS", GetStatus(_tempColumnList, "STATUS")));
            _g2ASystemAlarmColumnList.Add(new Column("OCCURRED", GetStatus(_tempColumnList, "OCCURRED")));
            _g2ASystemAlarmColumnList.Add(new Column("RESTORED", GetStatus(_tempColumnList, "RESTORED")));
            _g2ASystemAlarmColumnList.Add(new Column("CHECKED", GetStatus(_tempColumnList, "CHECKED")));
            _g2ASystemAlarmColumnList.Add(new Column("CH_NUM", GetStatus(_tempColumnList, "CH_NUM")));
            _g2ASystemAlarmColumnList.Add(new Column("NET_STA", GetStatus(_tempColumnList, "NET_STA")));
            _g2ASystemAlarmColumnList.Add(new Column("DEV_NAME", GetStatus(_tempColumnList, "DEV_NAME")));
            _g2ASystemAlarmColumnList.Add(new Column("SCRN_NO", GetStatus(_tempColumnList, "SCRN_NO")));
            _g2ASystemAlarmColumnList.Add(new Column("DEF_SCR_NO", GetStatus(_tempColumnList, "DEF_SCR_NO")));
            _g2ASystemAlarmColumnList.Add(new Column("OBJECT_ID", GetStatus(_tempColumnList, "OBJECT_ID")));
            _g2ASystemAlarmColumnList.Add(new Column("FUNCTION_NAME", GetStatus(_tempColumnList, "FUNCTION_NAME")));
            _g2ASystemAlarmColumnList.Add(new Column("DRIVE", GetStatus(_tempColumnList, "DRIVE")));
        }
        /// <summary>
        /// Same pattern as the system alarm list, with COMMENT as the column that is always
        /// included, followed by 12 columns read from the settings.
        /// </summary>
        private void FillG2AUserAlarmColumnList()
        {
            var _tempColumnList = ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.FirstOrDefault(x => x.FileType.Equals("G2AUserAlarm", StringComparison.OrdinalIgnoreCase));
            _g2AUserAlarmColumnList.Add(new Column("COMMENT", true));
            _g2AUserAlarmColumnList.Add(new Column("UPPER_NO", GetStatus(_tempColumnList, "UPPER_NO")));
            _g2AUserAlarmColumnList.Add(new Column("MIDDLE_NO", GetStatus(_tempColumnList, "MIDDLE_NO")));
            _g2AUserAlarmColumnList.Add(new Column("COMMENT_NO", GetStatus(_tempColumnList, "COMMENT_NO")));
            _g2AUserAlarmColumnList.Add(new Column("STATUS", GetStatus(_tempColumnList, "STATUS")));
            _g2AUserAlarmColumnList.Add(new Column("OCCURRED", GetStatus(_tempColumnList, "OCCURRED")));
            _g2AUserAlarmColumnList.Add(new Column("RESTORED", GetStatus(_tempColumnList, "RESTORED")));
            _g2AUserAlarmColumnList.Add(new Column("CHECKED", GetStatus(_tempColumnList, "CHECKED")));
            _g2AUserAlarmColumnList.Add(new Column("LEVEL", GetStatus(_tempColumnList, "LEVEL")));
            _g2AUserAlarmColumnList.Add(new Column("GROUP", GetStatus(_tempColumnList, "GROUP")));
            _g2AUserAlarmColumnList.Add(new Column("OCCUR_FREQ", GetStatus(_tempColumnList, "OCCUR_FREQ")));
            _g2AUserAlarmColumnList.Add(new Column("CUM_TIME", GetStatus(_tempColumnList, "CUM_TIME")));
            _g2AUserAlarmColumnList.Add(new Column("DOWN_TIME", GetStatus(_tempColumnList, "DOWN_TIME")));
        }
        /// <summary>
        /// Same pattern again, with NO always included, followed by 17 columns read from the
        /// settings.
        /// </summary>
        private void FillG2OColumnList()
        {
            var _tempColumnList = ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.FirstOrDefault(x => x.FileType.Equals("G2O", StringComparison.OrdinalIgnoreCase));
            _g2OFileColumnList.Add(new Column("NO", true));
            _g2OFileColumnList.Add(new Column("DATE", GetStatus(_tempColumnList, "DATE")));
            _g2OFileColumnList.Add(new Column("SCRN_NO", GetStatus(_tempColumnList, "SCRN_NO")));
            _g2OFileColumnList.Add(new Column("ACT_ABBR", GetStatus(_tempColumnList, "ACT_ABBR")));
            _g2OFileColumnList.Add(new Column("ACTION", GetStatus(_tempColumnList, "ACTION")));
            _g2OFileColumnList.Add(new Column("OPNAME", GetStatus(_tempColumnList, "OPNAME")));
            _g2OFileColumnList.Add(new Column("OPERATOR", GetStatus(_tempColumnList, "OPERATOR")));
            _g2OFileColumnList.Add(new Column("OPE_ID", GetStatus(_tempColumnList, "OPE_ID")));
            _g2OFileColumnList.Add(new Column("USER_ID", GetStatus(_tempColumnList, "USER_ID")));
            _g2OFileColumnList.Add(new Column("SUB_NO", GetStatus(_tempColumnList, "SUB_NO")));
            _g2OFileColumnList.Add(new Column("DATA_TYPE", GetStatus(_tempColumnList, "DATA_TYPE")));
            _g2OFileColumnList.Add(new Column("CH_NUM", GetStatus(_tempColumnList, "CH_NUM")));
            _g2OFileColumnList.Add(new Column("NET_STA", GetStatus(_tempColumnList, "NET_STA")));
            _g2OFileColumnList.Add(new Column("DEV_NAME", GetStatus(_tempColumnList, "DEV_NAME")));
            _g2OFileColumnList.Add(new Column("CHG_VALUE", GetStatus(_tempColumnList, "CHG_VALUE")));
            _g2OFileColumnList.Add(new Column("CHG_VALUE_CONT", GetStatus(_tempColumnList, "CHG_VALUE_CONT")));
            _g2OFileColumnList.Add(new Column("PREV_VALUE", GetStatus(_tempColumnList, "PREV_VALUE")));
            _g2OFileColumnList.Add(new Column("PREV_VALUE_DISP", GetStatus(_tempColumnList, "PREV_VALUE_DISP")));
        }

        /// <summary>
        /// A column counts as included unless a saved entry exists and lists it with Include false.
        /// For example, if the saved G2O entry lists DATE as false and omits OPNAME, DATE yields
        /// false and OPNAME yields true; with no saved G2O entry at all, every column yields true.
        /// </summary>
        private bool GetStatus(ColumnData _tempColumnList, string columnName)
        {
            if (_tempColumnList != null)
            {
                var _isVisible = _tempColumnList.ColumnList.FirstOrDefault(x => x.Name.Equals(columnName, StringComparison.OrdinalIgnoreCase));
                return _isVisible == null || _isVisible.Include;
            }
            return true;
        }

        private Dictionary<string, string> GetFileTypes()
        {
            return new Dictionary<string, string>() {
               
                {"G2ASystemAlarm",Resources.G2ASystemAlarmFile},
                {"G2AUserAlarm",Resources.G2AUserAlarmFile},
                {"G2O",Resources.G2O},
            };
        }

        private void OnOK()
        {
            try
            {
                // Edits to columns already sit in the stored lists, because the wrappers write
                // through, so only these two settings need copying.
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.IncludeResourceFileInfo = IncludeResourceFileInfo;
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.SelectedFileType = SelFileType;
                // The key column of each type is forced back to included, so the saved settings
                // contain it even if it was unchecked in the view. If a lookup finds nothing, the
                // exception is logged below and the dialog stays open.
                _g2ASystemAlarmColumnList.FirstOrDefault(x => x.Name.Equals("ERROR_NO", StringComparison.OrdinalIgnoreCase)).Include = true;
                _g2AUserAlarmColumnList.FirstOrDefault(x => x.Name.Equals("COMMENT", StringComparison.OrdinalIgnoreCase)).Include = true;
                _g2OFileColumnList.FirstOrDefault(x => x.Name.Equals("NO", StringComparison.OrdinalIgnoreCase)).Include = true;

                // The saved list is rebuilt from scratch with exactly three entries. ToList
                // creates new lists, but they hold the same Column objects as this view model.
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.Clear();
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.Add(new ColumnData { FileType = "G2ASystemAlarm", ColumnList = _g2ASystemAlarmColumnList.ToList() });
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.Add(new ColumnData { FileType = "G2AUserAlarm", ColumnList = _g2AUserAlarmColumnList.ToList() });
                ToolSettingsData.Instance.ConfigData.AppSettings.ReportFormatting.ColumnDataList.Add(new ColumnData { FileType = "G2O", ColumnList = _g2OFileColumnList.ToList() });
                
                // Reached only when every step above succeeded; after any exception the dialog is
                // not closed.
                dialogService.CloseDialog();
            }
            catch (Exception exc)
            {
                Logger.Logger.Log(exc);
            }
        }

        /// <summary>
        /// The try block also covers the awaited dialog, so an exception after the await is logged
        /// here instead of escaping the async void method.
        /// </summary>
        private async void RestoreDefault()
        {
            try
            {
                Messenger.Default.Send<NotificationMessage<string>>(new NotificationMessage<string>("SettingViewModel : RestoreDefault : Start", string.Empty), CommonUtilityData.TokenLogManager);
                // Only a true answer from the yes/no box resets anything; a false answer leaves
                // every setting as it was.
                var _result = await this.dialogService.ShowYesNoMessagBox(Resources.ReportFormattingDefaultSettingsMsg, MessageTypes.Warning);
                if (_result)
                {
                    UpdateAllProperties();
                }
            }
            catch (Exception exc)
            {
                Logger.Logger.Log(exc);
            }
        }
        private void UpdateAllProperties()
        {
            try
            {
                IncludeResourceFileInfo = true;
                // Needed because IncludeResourceFileInfo does not raise its own notification.
                RaisePropertyChanged("IncludeResourceFileInfo");

                // Resets every column of all three types, key columns included, and not only those
                // of the type shown.
                SetColumnListDefualtValues(_g2ASystemAlarmColumnList);
                SetColumnListDefualtValues(_g2AUserAlarmColumnList);
                SetColumnListDefualtValues(_g2OFileColumnList);

                ColumnList.Clear();
                
                // With G2O shown, the first assignment snapshots the G2O list (already all
                // included) and selects None. The second finds None selected, so it snapshots
                // nothing, then selects G2ASystemAlarm and raises both notifications so the view
                // shows the reset system alarm columns.
                SelFileType = ReportFormattingFileTypes.None;
                SelFileType = ReportFormattingFileTypes.G2ASystemAlarm;
            }
            catch (Exception exc)
            {
                Logger.Logger.Log(exc);
            }
        }

        private void SetColumnListDefualtValues(ObservableCollection<Column> _columnList)
        {
            // ToList iterates over a separate list; each Column's Include is set in place.
            _columnList.ToList().ForEach(x =>
            {
                x.Include = true;
            });
        }

        private void SelectAllColumns()
        {
            // These wrappers are new and are not the ones the view is bound to, so their own
            // Include notifications reach nothing; the ColumnList notification that follows makes
            // the view rebuild and show the change.
            ColumnList.ToList().ForEach(x =>
            {
                x.Include = true;
            });
            RaisePropertyChanged("ColumnList");
        }

        private void DeselectAllColumns()
        {
            // Every column of the selected type is cleared first, then its key column is set back
            // to included.
            ColumnList.ToList().ForEach(x =>
            {
                x.Include = false;
            });
            if (SelFileType == ReportFormattingFileTypes.G2ASystemAlarm)
            {
                // This ColumnList call builds new wrappers, but they wrap the same Column objects
                // cleared above, so the change lands on the stored list.
                ColumnList.FirstOrDefault(x => x.Name.Equals("ERROR_NO", StringComparison.OrdinalIgnoreCase)).Include = true;
            }
            else if (SelFileType == ReportFormattingFileTypes.G2AUserAlarm)
            {
                ColumnList.FirstOrDefault(x => x.Name.Equals("COMMENT", StringComparison.OrdinalIgnoreCase)).Include = true;
            }
            else if (SelFileType == ReportFormattingFileTypes.G2O)
            {
                ColumnList.FirstOrDefault(x => x.Name.Equals("NO", StringComparison.OrdinalIgnoreCase)).Include = true;
            }
            RaisePropertyChanged("ColumnList");
        }
    }

    /// <summary>
    /// Exposes a Column with change notifications, holding a reference to it rather than a copy, so
    /// every assignment changes the Column shared with the stored list.
    /// </summary>
    public class ColumnViewModel : ViewModelBase
    {
        private Column column;

        public ColumnViewModel(Column column)
        {
            this.column = column;
        }

        public bool Include
        {
            get
            {
                return column.Include;
            }
            set
            {
                // The value goes to the shared Column first, then listeners bound to this wrapper
                // are told to refresh.
                column.Include = value;
                RaisePropertyChanged("Include");
            }
        }

        public string Name
        {
            get
            {
                return column.Name;
            }
            set
            {
                // Like Include, the new name is written to the shared Column before the
                // notification is raised.
                column.Name = value;
                RaisePropertyChanged("Name");
            }
        }
    }
}
