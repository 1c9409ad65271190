/*
 * Backs a dialog that edits page header and footer settings: three positions (left, center, right)
 * for each, and each position has a selected flag, a text and an enabled flag for its text box.
 * The constructor wires the commands, clears every value and then loads the current values from
 * the shared configuration object reached through ToolSettingsData.Instance. OK runs
 * IsEverythingValid, which stops at the first failed rule, shows one message and focuses the
 * offending control. Only when every check passes are all values written back, the user data saved
 * and the dialog closed. Cancel and the defaults command never touch the configuration.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using MelbeFen.Helper;
using MelbeFen.Properties;
using Logger;
using Utilities;

namespace MelbeFen.HeaderFooterSettings.ViewModel
{
    public class HeaderFooterSettingsViewModel : ViewModelBase
    {
        #region FIELDS
        
        #region HEADER FIELDS

        /// <summary>
        /// Header state for each position: a selected flag, the text, and an enabled flag for the
        /// text box. The setters keep each enabled flag equal to insertHeader &amp;&amp; that
        /// position's selected flag.
        /// </summary>
        bool insertHeader;
        bool leftHeaderSelected;
        string leftHeaderData;
        bool leftHeaderDataEnabled;
        bool centerHeaderSelected;
        string centerHeaderData;
        bool centerHeaderDataEnabled;
        bool rightHeaderSelected;
        string rightHeaderData;
        bool rightHeaderDataEnabled;

        #endregion

        #region FOOTER FIELDS
        
        /// <summary>
        /// Footer state, kept the same way as the header fields: each footer enabled flag equals
        /// insertFooter &amp;&amp; that position's selected flag.
        /// </summary>
        bool insertFooter;
        bool leftFooterSelected;
        string leftFooterData;
        bool leftFooterDataEnabled;
        bool centerFooterSelected;
        string centerFooterData;
        bool rightFooterDataEnabled;
        bool rightFooterSelected;
        string rightFooterData;
        bool centerFooterDataEnabled;
        

        #endregion

        #region DIALOG FIELDS

        /// <summary>
        /// Used for every message box and for closing the dialog. It is stored from the constructor
        /// without a null check, so a null service fails on the first message or close.
        /// </summary>
        ICustomDialogService dialogService;
        bool IsWindowClose;

        #endregion

        #endregion
        #region PROPERTIES

        #region HEADER PROPERTIES

        /// <summary>
        /// Master switch for the header. It updates all three header enabled flags, so turning it
        /// on only enables text boxes whose position is already selected.
        /// </summary>
        public bool InsertHeader
        {
            get
            {
                return insertHeader;
            }
            set
            {
                insertHeader = value;
                // Uses the backing fields rather than the properties, because only the stored
                // selection matters here. For example, if Left is selected and Center is not,
                // turning the switch on gives Left enabled and Center disabled.
                if (value)
                {
                    LeftHeaderDataEnabled = leftHeaderSelected;
                    CenterHeaderDataEnabled = centerHeaderSelected;
                    RightHeaderDataEnabled = rightHeaderSelected;
                }
                else
                {
                    // Turning the switch off disables every header text box but keeps the
                    // selections and texts. Turning it back on restores the previous enabled
                    // state.
                    LeftHeaderDataEnabled = false;
                    CenterHeaderDataEnabled = false;
                    RightHeaderDataEnabled = false;
                }

                RaisePropertyChanged(() => InsertHeader);
                RaisePropertyChanged(() => LeftHeaderDataEnabled);
                RaisePropertyChanged(() => CenterHeaderDataEnabled);
                RaisePropertyChanged(() => RightHeaderDataEnabled);
            }
        }

        /// <summary>
        /// Selecting a position enables its text box only while InsertHeader is on. Selecting Left
        /// with InsertHeader off leaves LeftHeaderDataEnabled false until the switch is turned on.
        /// </summary>
        public bool LeftHeaderSelected
        {
            get
            {
                return leftHeaderSelected;
            }
            set
            {
                leftHeaderSelected = value;
                RaisePropertyChanged(() => LeftHeaderSelected);
                LeftHeaderDataEnabled = InsertHeader && value;
                RaisePropertyChanged(() => LeftHeaderDataEnabled);
                
            }
        }

        /// <summary>
        /// The getter turns a null backing value into an empty string. Validation and OnOK
        /// therefore never see null, and a null loaded from configuration is written back as an
        /// empty string after OK.
        /// </summary>
        public string LeftHeaderData
        {
            get
            {
                if (leftHeaderData != null)
                    return leftHeaderData;
                else
                    return "";
            }
            set
            {
                leftHeaderData = value;
                RaisePropertyChanged(() => LeftHeaderData);
            }
        }

        /// <summary>
        /// Bound to the text box's enabled state. The setter has no guard, so assigning it directly
        /// can break the rule enabled == InsertHeader &amp;&amp; LeftHeaderSelected until one of
        /// those two properties is set again.
        /// </summary>
        public bool LeftHeaderDataEnabled
        {
            get
            {
                return leftHeaderDataEnabled;
            }
            set
            {
                leftHeaderDataEnabled = value;
                RaisePropertyChanged(() => LeftHeaderDataEnabled);
            }
        }

        /// <summary>
        /// Works like LeftHeaderSelected for the center position: CenterHeaderDataEnabled becomes
        /// InsertHeader &amp;&amp; value.
        /// </summary>
        public bool CenterHeaderSelected
        {
            get
            {
                return centerHeaderSelected;
            }
            set
            {
                centerHeaderSelected = value;
                RaisePropertyChanged(() => CenterHeaderSelected);
                CenterHeaderDataEnabled = InsertHeader && value;
                RaisePropertyChanged(() => CenterHeaderDataEnabled);
            }
        }

        /// <summary>
        /// Like LeftHeaderData, this reads as an empty string when the backing field is null.
        /// </summary>
        public string CenterHeaderData
        {
            get
            {
                if (centerHeaderData != null)
                    return centerHeaderData;
                else
                    return "";
            }
            set
            {
                centerHeaderData = value;
                RaisePropertyChanged(() => CenterHeaderData);
            }
        }

        /// <summary>
        /// Derived from InsertHeader and CenterHeaderSelected by their setters; a direct assignment
        /// is not checked against them.
        /// </summary>
        public bool CenterHeaderDataEnabled
        {
            get
            {
                return centerHeaderDataEnabled;
            }
            set
            {
                centerHeaderDataEnabled = value;
                RaisePropertyChanged(() => CenterHeaderDataEnabled);
            }
        }

        /// <summary>
        /// Works like LeftHeaderSelected for the right position: RightHeaderDataEnabled becomes
        /// InsertHeader &amp;&amp; value.
        /// </summary>
        public bool RightHeaderSelected
        {
            get
            {
                return rightHeaderSelected;
            }
            set
            {
                rightHeaderSelected = value;
                RaisePropertyChanged(() => RightHeaderSelected);
                RightHeaderDataEnabled = InsertHeader && value;
                RaisePropertyChanged(() => RightHeaderDataEnabled);
            }
        }

        /// <summary>
        /// Reads as an empty string when the backing field is null, like the other position texts.
        /// </summary>
        public string RightHeaderData
        {
            get
            {
                if (rightHeaderData != null)
                    return rightHeaderData;
                else
                    return "";
            }
            set
            {
                rightHeaderData = value;
                RaisePropertyChanged(() => RightHeaderData);
            }
        }

        /// <summary>
        /// Derived from InsertHeader and RightHeaderSelected by their setters; a direct assignment
        /// is not checked against them.
        /// </summary>
        public bool RightHeaderDataEnabled
        {
            get
            {
                return rightHeaderDataEnabled;
            }
            set
            {
                rightHeaderDataEnabled = value;
                RaisePropertyChanged(() => RightHeaderDataEnabled);
            }
        }

        #endregion

        #region FOOTER PROPERTIES

        /// <summary>
        /// Master switch for the footer, with the same rules as InsertHeader. When on, each footer
        /// text box is enabled only if its position is selected; when off, all three are disabled,
        /// but selections and texts are kept.
        /// </summary>
        public bool InsertFooter
        {
            get
            {
                return insertFooter;
            }
            set
            {
                insertFooter = value;
                if (value)
                {

                    LeftFooterDataEnabled = leftFooterSelected;
                    CenterFooterDataEnabled = centerFooterSelected;
                    RightFooterDataEnabled = rightFooterSelected;
                }
                else
                {
                    LeftFooterDataEnabled = false;
                    CenterFooterDataEnabled = false;
                    RightFooterDataEnabled = false;
                }

                RaisePropertyChanged(() => InsertFooter);
                RaisePropertyChanged(() => LeftFooterDataEnabled);
                RaisePropertyChanged(() => CenterFooterDataEnabled);
                RaisePropertyChanged(() => RightFooterDataEnabled);
            }
        }

        /// <summary>
        /// The enabled flag is computed before either change notification is raised, so a view that
        /// reacts to LeftFooterSelected already sees the updated LeftFooterDataEnabled.
        /// </summary>
        public bool LeftFooterSelected
        {
            get
            {
                return leftFooterSelected;
            }
            set
            {
                leftFooterSelected = value;
                LeftFooterDataEnabled = InsertFooter && value;
                
                RaisePropertyChanged(() => LeftFooterSelected);
                RaisePropertyChanged(() => LeftFooterDataEnabled);
            }
        }

        /// <summary>
        /// Returns an empty string in place of null, so IsNullOrEmpty checks and the value saved in
        /// OnOK get an empty string.
        /// </summary>
        public string LeftFooterData
        {
            get
            {
                if (leftFooterData != null)
                    return leftFooterData;
                else
                    return "";
            }
            set
            {
                leftFooterData = value;
                RaisePropertyChanged(() => LeftFooterData);
            }
        }

        /// <summary>
        /// Kept equal to InsertFooter &amp;&amp; LeftFooterSelected by those setters; this setter
        /// does not enforce that.
        /// </summary>
        public bool LeftFooterDataEnabled
        {
            get
            {
                return leftFooterDataEnabled;
            }
            set
            {
                leftFooterDataEnabled = value;
                RaisePropertyChanged(() => LeftFooterDataEnabled);
            }
        }

        /// <summary>
        /// CenterFooterDataEnabled follows InsertFooter &amp;&amp; value, the same rule as for the
        /// other positions.
        /// </summary>
        public bool CenterFooterSelected
        {
            get
            {
                return centerFooterSelected;
            }
            set
            {
                centerFooterSelected = value;
                RaisePropertyChanged(() => CenterFooterSelected);
                CenterFooterDataEnabled = InsertFooter && value;
                RaisePropertyChanged(() => CenterFooterDataEnabled);
            }
        }

        /// <summary>
        /// Reads as an empty string when nothing or null was stored.
        /// </summary>
        public string CenterFooterData
        {
            get
            {
                if (centerFooterData != null)
                    return centerFooterData;
                else
                    return "";
            }
            set
            {
                centerFooterData = value;
                RaisePropertyChanged(() => CenterFooterData);
            }
        }

        /// <summary>
        /// Derived from InsertFooter and CenterFooterSelected; a direct assignment is not checked
        /// against them.
        /// </summary>
        public bool CenterFooterDataEnabled
        {
            get
            {
                return centerFooterDataEnabled;
            }
            set
            {
                centerFooterDataEnabled = value;
                RaisePropertyChanged(() => CenterFooterDataEnabled);
            }
        }

        /// <summary>
        /// RightFooterDataEnabled follows InsertFooter &amp;&amp; value.
        /// </summary>
        public bool RightFooterSelected
        {
            get
            {
                return rightFooterSelected;
            }
            set
            {
                rightFooterSelected = value;
                RaisePropertyChanged(() => RightFooterSelected);
                RightFooterDataEnabled = InsertFooter && value;
                RaisePropertyChanged(() => RightFooterDataEnabled);
            }
        }

        /// <summary>
        /// Reads as an empty string when nothing or null was stored.
        /// </summary>
        public string RightFooterData
        {
            get
            {
                if (rightFooterData != null)
                    return rightFooterData;
                else
                    return "";
            }
            set
            {
                rightFooterData = value;
                RaisePropertyChanged(() => RightFooterData);
            }
        }

        /// <summary>
        /// Derived from InsertFooter and RightFooterSelected; a direct assignment is not checked
        /// against them.
        /// </summary>
        public bool RightFooterDataEnabled
        {
            get
            {
                return rightFooterDataEnabled;
            }
            set
            {
                rightFooterDataEnabled = value;
                RaisePropertyChanged(() => RightFooterDataEnabled);
            }
        }

        #endregion

        #region COMMANDS

        /// <summary>
        /// Holds the OK command. The command parameter is the SetFocusToField object whose controls
        /// IsEverythingValid focuses when a rule fails.
        /// </summary>
        private RelayCommand<SetFocusToField> _okCommand;
        public RelayCommand<SetFocusToField> OkButtonCommand
        {
            get
            {
                // A new command bound to OnOK is built on every read of the property, and the
                // field keeps only the most recent one.
                _okCommand = new RelayCommand<SetFocusToField>(OnOK, false);
                return _okCommand;
            }
        }

        /// <summary>
        /// Asks for confirmation, then clears all header and footer values in the dialog only.
        /// </summary>
        public ICommand DefaultSettingsCommand { get; set; }

        /// <summary>
        /// Closes the dialog without writing anything to the configuration.
        /// </summary>
        public ICommand CancelButtonCommand { get; set; }

        /// <summary>
        /// Takes the window's CancelEventArgs when the dialog is closing.
        /// </summary>
        public ICommand ClosingCommand { get; set; }

        /// <summary>
        /// Takes the CheckBox to focus, typically passed from a keyboard shortcut binding.
        /// </summary>
        public ICommand SetCheckBoxFocusShortCutCommand { get; set; }

        #endregion

        #endregion
        #region CONSTRUCTOR

        /// <summary>
        /// Commands are created first so bindings find them. ResetAll then sets every field through
        /// its setter, and GetSettings overwrites those values with the stored configuration, so
        /// the dialog opens showing the saved settings.
        /// </summary>
        public HeaderFooterSettingsViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            DefaultSettingsCommand = new RelayCommand(RestoreDefaultSettings, false);
            CancelButtonCommand = new RelayCommand(CancelWindow, false);
            ClosingCommand = new RelayCommand<CancelEventArgs>(OnClosing, false);
            SetCheckBoxFocusShortCutCommand = new RelayCommand<CheckBox>(SetCheckBoxFocusShortCut, false);
            ResetAll();
            GetSettings();
        }

        #endregion
        #region methods

        /// <summary>
        /// Moves keyboard focus to the given check box. A null parameter throws here, since there
        /// is no check.
        /// </summary>
        private void SetCheckBoxFocusShortCut(CheckBox obj)
        {
            obj.Focus();
        }

        /// <summary>
        /// Loads the dialog from the configuration singleton. Missing HeaderData or FooterData
        /// objects are created first, so the reads below cannot fail on null, and a fresh install
        /// starts from those objects' default values.
        /// </summary>
        private void GetSettings()
        {
            if (Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData == null)
            {
                Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData = new Model.Configuration.HeaderData();
            }
            if (Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData == null)
            {
                Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData = new Model.Configuration.FooterData();
            }

            #region HEADER

            // InsertHeader is set before the selections here, but either order gives the same
            // enabled flags, because both setters compute them from the same two values.
            InsertHeader = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.InsertHeader;
            LeftHeaderSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.LeftHeader;
            CenterHeaderSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.CenterHeader;
            RightHeaderSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.RightHeader;
            // Texts are loaded after the flags; a null stored text reads back as an empty string
            // through the getters.
            LeftHeaderData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.LeftHeaderData;
            CenterHeaderData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.CenterHeaderData;
            RightHeaderData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.RightHeaderData;

            #endregion
    
            #region FOOTER

            // Footer values load the same way as the header: switch, then selections, then texts.
            InsertFooter = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.InsertFooter;
            LeftFooterSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.LeftFooter;
            CenterFooterSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.CenterFooter;
            RightFooterSelected = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.RightFooter;
            LeftFooterData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.LeftFooterData;
            CenterFooterData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.CenterFooterData;
            RightFooterData = Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.RightFooterData;

            #endregion
        }

        /// <summary>
        /// Checks the dialog's values in fixed stages, each run only while IsValid is still true.
        /// The stages are: header, then footer, for missing selection or empty text; then the size
        /// check, the line-count check, the per-line check and the text check, each for header then
        /// footer. Positions go left, center, right within each stage.
        /// </summary>
        private bool IsEverythingValid(SetFocusToField controls)
        {
            bool IsValid = true;
            // Nothing in the header is checked while InsertHeader is off, and unselected positions
            // are never checked even when they hold text. For example, Right unselected with a
            // very long text still passes.
            if (InsertHeader)
            {
                // With the header switched on, at least one position must be selected. Otherwise
                // focus goes to the left check box, the first position in the row.
                if (!LeftHeaderSelected && !CenterHeaderSelected && !RightHeaderSelected)
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.NoHeaderPositionsSelectedInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderCheckBox).Focus();
                }
                else if (LeftHeaderSelected && string.IsNullOrEmpty(LeftHeaderData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyLeftHeaderInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderTextBox).Focus();
                }
                else if (CenterHeaderSelected && string.IsNullOrEmpty(CenterHeaderData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyCenterHeaderInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.CenterHeaderTextBox).Focus();
                }
                else if (RightHeaderSelected && string.IsNullOrEmpty(RightHeaderData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyRightHeaderInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.RightHeaderTextBox).Focus();
                }
            }
            // The footer is checked only if the header passed, so at most one message is shown per
            // OK press.
            if (IsValid && InsertFooter)
            {
                if (!LeftFooterSelected && !CenterFooterSelected && !RightFooterSelected)
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.NoFooterPositionsSelectedInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterCheckBox).Focus();
                }
                else if (LeftFooterSelected && string.IsNullOrEmpty(LeftFooterData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyLeftFooterInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterTextBox).Focus();
                }
                else if (CenterFooterSelected && string.IsNullOrEmpty(CenterFooterData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyCenterFooterInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.CenterFooterTextBox).Focus();
                }
                else if (RightFooterSelected && string.IsNullOrEmpty(RightFooterData))
                {
                    IsValid = false;
                    dialogService.ShowMessageBox(Resources.EmptyRightFooterInfoMsg, MessageTypes.Information);
                    ((UIElement)controls.RightFooterTextBox).Focus();
                }
            }
            // Size limits run only after every selected position has non-empty text, so the
            // helpers never receive an empty string from these calls.
            if (IsValid && InsertHeader)
            {
                if (LeftHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(LeftHeaderData))
                {
                    IsValid = false;
                    // The message resource holds a "[Position]" placeholder that is replaced with
                    // the position's display name.
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.LeftHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderTextBox).Focus();
                }
                else if (CenterHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(CenterHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.CenterHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterHeaderTextBox).Focus();
                }
                else if (RightHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(RightHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.RightHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightHeaderTextBox).Focus();
                }
            }
            // Footer size check, reached only when every header check so far has passed.
            if (IsValid && InsertFooter)
            {
                if (LeftFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(LeftFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.LeftFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterTextBox).Focus();
                }
                else if (CenterFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(CenterFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.CenterFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterFooterTextBox).Focus();
                }
                else if (RightFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo200Bytes(RightFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedInfoMsg.Replace("[Position]", Resources.RightFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightFooterTextBox).Focus();
                }
            }
            // Line-count checks for the header, run after all size checks for both sections have
            // passed.
            if (IsValid && InsertHeader)
            {
                if (LeftHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(LeftHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.LeftHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderTextBox).Focus();
                }
                else if (CenterHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(CenterHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.CenterHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterHeaderTextBox).Focus();
                }
                else if (RightHeaderSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(RightHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.RightHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightHeaderTextBox).Focus();
                }
            }
            // Footer line-count checks follow the same left, center, right order.
            if (IsValid && InsertFooter)
            {
                if (LeftFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(LeftFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.LeftFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterTextBox).Focus();
                }
                else if (CenterFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(CenterFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.CenterFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterFooterTextBox).Focus();
                }
                else if (RightFooterSelected && !Helper.HeaderFooterSettings.IsLessThanOrEqualTo5Lines(RightFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxLinesReachedInfoMsg.Replace("[Position]", Resources.RightFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightFooterTextBox).Focus();
                }
            }
            // Per-line length checks for the header, reached only when the earlier stages found
            // nothing.
            if (IsValid && InsertHeader)
            {
                if (LeftHeaderSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(LeftHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.LeftHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderTextBox).Focus();
                }
                else if (CenterHeaderSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(CenterHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.CenterHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterHeaderTextBox).Focus();
                }
                else if (RightHeaderSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(RightHeaderData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.RightHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightHeaderTextBox).Focus();
                }
            }
            // Footer per-line checks. A failure here means the header passed all three
            // size-related stages.
            if (IsValid && InsertFooter)
            {
                if (LeftFooterSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(LeftFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.LeftFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterTextBox).Focus();
                }
                else if (CenterFooterSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(CenterFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.CenterFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterFooterTextBox).Focus();
                }
                else if (RightFooterSelected && !Helper.HeaderFooterSettings.DoesAllLinesContainsLessThan40Chars(RightFooterData))
                {
                    IsValid = false;
                    string str = Resources.MaxTextReachedPerLineInfoMsg.Replace("[Position]", Resources.RightFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightFooterTextBox).Focus();
                }
            }
            // The text check runs last for the header, so a text that is both too long and has
            // invalid content reports the length problem first.
            if (IsValid && InsertHeader)
            {
                if (LeftHeaderSelected && !Helper.HeaderFooterSettings.IsValidText(LeftHeaderData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.LeftHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftHeaderTextBox).Focus();
                }
                else if (CenterHeaderSelected && !Helper.HeaderFooterSettings.IsValidText(CenterHeaderData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.CenterHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterHeaderTextBox).Focus();
                }
                else if (RightHeaderSelected && !Helper.HeaderFooterSettings.IsValidText(RightHeaderData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.RightHeaderM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightHeaderTextBox).Focus();
                }
            }
            // Last stage: the footer text check. Passing it leaves IsValid true.
            if (IsValid && InsertFooter)
            {
                if (LeftFooterSelected && !Helper.HeaderFooterSettings.IsValidText(LeftFooterData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.LeftFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.LeftFooterTextBox).Focus();
                }
                else if (CenterFooterSelected && !Helper.HeaderFooterSettings.IsValidText(CenterFooterData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.CenterFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.CenterFooterTextBox).Focus();
                }
                else if (RightFooterSelected && !Helper.HeaderFooterSettings.IsValidText(RightFooterData))
                {
                    IsValid = false;
                    string str = Resources.InvalidTextInfoMsg.Replace("[Position]", Resources.RightFooterM);
                    dialogService.ShowMessageBox(str, MessageTypes.Information);
                    ((UIElement)controls.RightFooterTextBox).Focus();
                }
            }
            return IsValid;
        }

        /// <summary>
        /// Validation runs outside the try, so an exception from a message box or focus call is not
        /// caught here. If validation fails, nothing is written and the dialog stays open.
        /// </summary>
        private void OnOK(SetFocusToField ctrl)
        {
            bool valid = IsEverythingValid(ctrl);
            try
            {
                if (valid)
                {
                    // All values are copied, including the texts of unselected positions, so
                    // turning a position back on later restores its text.
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.InsertHeader = this.InsertHeader;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.LeftHeader = this.LeftHeaderSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.LeftHeaderData = this.LeftHeaderData;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.CenterHeader = this.CenterHeaderSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.CenterHeaderData = this.CenterHeaderData;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.RightHeader = this.RightHeaderSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.HeaderData.RightHeaderData = this.RightHeaderData;

                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.InsertFooter = this.InsertFooter;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.LeftFooter = this.LeftFooterSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.LeftFooterData = this.LeftFooterData;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.CenterFooter = this.CenterFooterSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.CenterFooterData = this.CenterFooterData;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.RightFooter = this.RightFooterSelected;
                    Model.Configuration.ToolSettingsData.Instance.ConfigData.AppSettings.FooterData.RightFooterData = this.RightFooterData;

                    // Settings are saved before closing. If saving throws, the in-memory
                    // configuration already holds the new values, the exception is logged and the
                    // dialog stays open.
                    App.SaveUserData();
                    dialogService.CloseDialog();
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// The method is async void, so the try/catch is what keeps an exception from the message
        /// box or the reset from escaping unobserved; such errors are only logged.
        /// </summary>
        private async void RestoreDefaultSettings()
        {
            try
            {
                bool result = await dialogService.ShowYesNoMessagBox(Resources.HeaderFooterDefaultSettingsInfoMsg, MessageTypes.Question);
                // A yes answer resets only the view model; the configuration is changed only if
                // the user later presses OK.
                if (result)
                {
                    ResetAll();
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Selections and texts are cleared before the master switches, and the switches are
        /// cleared last. All six enabled flags end false whatever the earlier state was.
        /// </summary>
        private void ResetAll()
        {
            LeftHeaderSelected = false;
            CenterHeaderSelected = false;
            RightHeaderSelected = false;
            LeftHeaderData = string.Empty;
            CenterHeaderData = string.Empty;
            RightHeaderData = string.Empty;
            InsertHeader = false;
            LeftFooterSelected = false;
            CenterFooterSelected = false;
            RightFooterSelected = false;
            LeftFooterData = string.Empty;
            CenterFooterData = string.Empty;
            RightFooterData = string.Empty;
            InsertFooter = false;
        }

        /// <summary>
        /// Closes without copying anything back, so edits made in the dialog are dropped from the
        /// configuration's point of view.
        /// </summary>
        private void CancelWindow()
        {
            IsWindowClose = true;
            dialogService.CloseDialog();
        }

        /// <summary>
        /// Records the close only; Cancel on the event args is not set, so the window is always
        /// allowed to close.
        /// </summary>
        private void OnClosing(CancelEventArgs obj)
        {
            IsWindowClose = true;
        }

        /// <summary>
        /// Public, so code outside this view model can show the fixed message about copying in more
        /// than 200 characters. Nothing else changes.
        /// </summary>
        public void showMaxCharsErrorMessage()
        {
            dialogService.ShowMessageBox(Resources.CopiedMoreThan200CharsInfoMsg, MessageTypes.Information);
        }

        /// <summary>
        /// Shows the fixed message about pasted characters that are not supported. No view-model
        /// state changes.
        /// </summary>
        public void showInvalidCharsErrorMessage()
        {
            dialogService.ShowMessageBox(Resources.CopiedNotSupportedCharsInfoMsg, MessageTypes.Information);
        }

        #endregion
    }
}
