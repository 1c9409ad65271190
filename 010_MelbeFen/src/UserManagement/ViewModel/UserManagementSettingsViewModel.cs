/*
 * Backs a user-management settings dialog: it keeps an editable grid of users, checks and encrypts
 * new users' passwords, and writes the result to a settings file. The constructor builds the
 * user-group map, wires the command properties to their handlers and calls LoadData, which copies
 * the shared ToolUserSettingData.UserMgt store into UserDto and the login and PDF flags. The
 * checkbox handlers keep IsAllSelected and the Delete and Change Password button flags in step
 * with how many rows are checked, and they record SelectedUsername and UserId for the
 * change-password flow. OnOK copies UserDto back into ToolUserSettingData.UserMgt, and
 * SaveUserMgtSettingData serializes that store before the dialog closes.
 */
using MelbeFen.Service;
using MelbeFen.UserManagement.View;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using GalaSoft.MvvmLight.Messaging;
using Model.UserManager.Dto_s;
using Utilities;
using Utiities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Configuration = Model.Configuration;
using ToolUserSettingData = Model.Configuration.ToolUserSettingData;

namespace MelbeFen.UserManagement.ViewModel
{
    public class UserManagementSettingsViewModel : ViewModelBase
    {
        #region Private Variable

        /// <summary>
        /// Backs IsChecked. OnCheckAllUsers sets it to true; otherwise only the view assigns it.
        /// </summary>
        bool isChecked;
        bool isEbabledChangePasswordButton;               // Property For Using In ChanngePassword Button
        string userName;
        bool isEnableddeleteButton;
        /// <summary>
        /// Holds the encrypted password bytes of the row last passed to ShowSelectedRecord.
        /// ShowPasswordDialog falls back to the first grid row's password while this is null.
        /// </summary>
        byte[] oldPassword;
        ICustomDialogService dialogService;
        /// <summary>
        /// Backs the header checkbox. This class only assigns true or false, and OnCheckUser sets
        /// true only when every row is checked.
        /// </summary>
        bool? isAllSelected;
        ObservableCollection<Users> userDto;            // stores record in datagrid
        /// <summary>
        /// Holds the ciphertext from the most recent AddUser. If encryption throws, the earlier
        /// value (null on the first add) stays here and is stored in the new row.
        /// </summary>
        byte[] encrypted;
        bool isEnabledSelectAllCheckBox;                //Checkbox enabled/disable property
        /// <summary>
        /// Maps each selectable UserGroup to its localized display string. It is built once in the
        /// constructor and exposed through UserGroups.
        /// </summary>
        Dictionary<UserGroup, string> _userGroup;
        bool isEnabledAddButton;
        /// <summary>
        /// Replaced on every read of OkButtonCommand.
        /// </summary>
        RelayCommand _okCommand;

        #endregion

        #region Constructor
        /// <summary>
        /// The injected service shows this dialog's message boxes and closes it. ShowPasswordDialog
        /// creates a separate DialogService for the nested change-password view.
        /// </summary>
        public UserManagementSettingsViewModel(ICustomDialogService dialogService)
        {
            _userGroup = getUserGroup();
            this.dialogService = dialogService;
            AddUserCommand = new RelayCommand<object>(AddUser);
            DefaultSettingsCommand = new RelayCommand<object>(RestoreDefault);
            UserDto = new ObservableCollection<Users>();
            DeleteRecordsCommand = new RelayCommand<object>(DeleteRecords);
            ShowPasswordDialogCommand = new RelayCommand<object>(ShowPasswordDialog);
            GetSelectedRowCommand = new RelayCommand<Users>(ShowSelectedRecord);
            ShowPasswordCommand = new RelayCommand(ShowPassword);
            PasswordChangeCommnad = new RelayCommand<PasswordBox>(PasswordChanged);
            CheckUsersCommand = new RelayCommand(OnCheckUser);
            CheckAllUesrsCommand = new RelayCommand(OnCheckAllUsers);
            CancelButtonCommand = new RelayCommand(CancelWindow);
            ClearCommand = new RelayCommand<object>(ClearPassword);
            ShortCutCommandForDataGrid = new RelayCommand<object>(shortCutCommand);
            UserNameChangeCommand = new RelayCommand<TextBox>(UserNameChanged);
            ShowPasswordBxCommand = new RelayCommand(ShowPasswordBx);
            // LoadData copies IsAllSelected == true into each loaded row's IsChecked, so this must
            // be set first for every row to load unchecked.
            IsAllSelected = false;
            PreviewKeyDownCommand = new RelayCommand<KeyEventArgs>(RaisePreviewKeyDown);
            // Runs last because it needs the UserDto created above. It also assigns
            // EnableUserLogin, whose setter can call OnCheckAllUsers, and that method iterates
            // UserDto.
            LoadData();
        }
        #endregion
        #region Public Variable

        public RelayCommand CheckUsersCommand { get; private set; }
        public RelayCommand CheckAllUesrsCommand { get; private set; }
        /// <summary>
        /// Receives the PasswordBox itself and copies its Password into the Password property,
        /// because PasswordBox.Password is not a dependency property and cannot be bound.
        /// </summary>
        public ICommand PasswordChangeCommnad { get; set; }
        /// <summary>
        /// The view forwards key presses here, and RaisePreviewKeyDown runs OnOK on Return.
        /// </summary>
        public ICommand PreviewKeyDownCommand { get; set; }


        public ICommand AddUserCommand { get; set; }
        public ICommand DeleteRecordsCommand { get; set; }
        public ICommand GetSelectedRowCommand { get; set; }
        public ICommand ShowPasswordDialogCommand { get; set; }
        public ICommand ShowPasswordCommand { get; set; }
        public ICommand ShowPasswordBxCommand { get; set; }
        public ICommand CheckAllColumnsCommand { get; set; }
        public ICommand CancelButtonCommand { get; set; }
        public ICommand DefaultSettingsCommand { get; set; }
        public ICommand ClearCommand { get; set; }
        public ICommand ShortCutCommandForDataGrid { get; set; }
        public ICommand UserNameChangeCommand { get; set; }

        /// <summary>
        /// Command to save the settings on clicking of OK Button.
        /// </summary>
        public RelayCommand OkButtonCommand
        {
            // Each read creates a new RelayCommand over OnOK, so a binding that reads the property
            // twice gets two distinct command objects.
            get
            {
                _okCommand = new RelayCommand(OnOK);
                return _okCommand;
            }
        }

        /// <summary>
        /// ObjSettingUsers only carries UserId. ObjSettingUserMgt is the backing store for the
        /// EnableUserLogin and InsertUserNameonPDFReport properties, and CancelWindow resets its
        /// Users.
        /// </summary>
        public Users ObjSettingUsers = new Users();
        public Model.UserManager.Dto_s.UserManagement ObjSettingUserMgt = new Model.UserManager.Dto_s.UserManagement();
        /// <summary>
        /// Plain-text password copied from the PasswordBox by PasswordChanged. It raises no change
        /// notification of its own, so ShowPassword raises one by hand before revealing the text
        /// box.
        /// </summary>
        public string Password { get; set; }
        /// <summary>
        /// OnCheckUser sets this when exactly one row is checked. ShowPasswordDialog uses it unless
        /// it is Guid.Empty, in which case it takes the first row's id.
        /// </summary>
        public Guid UserId
        {
            get { return ObjSettingUsers.UserId; }
            set
            {
                ObjSettingUsers.UserId = value;
                RaisePropertyChanged(nameof(UserId));
            }
        }
        /// <summary>
        /// ShowPasswordDialog declares a local with the same name, which hides this field inside
        /// that method.
        /// </summary>
        string decryptedPassword = string.Empty;
        /// <summary>
        /// Turns the key and IV resource strings into bytes for both encryption in AddUser and
        /// decryption in ShowPasswordDialog, so both sides derive the same key bytes.
        /// </summary>
        UTF8Encoding utf8 = new UTF8Encoding();
        /// <summary>
        /// Property to enable/disable datagrid checkbox.
        /// </summary>
        public bool IsEnabledSelectAllCheckBox
        {
            get { return isEnabledSelectAllCheckBox; }
            set
            {
                // Set only notifies when the value actually changes; the next call notifies on
                // every assignment.
                Set(ref isEnabledSelectAllCheckBox, value);
                RaisePropertyChanged(nameof(IsEnabledSelectAllCheckBox));
            }
        }


        /// <summary>
        /// Property to enable/disable visibilty of show password Textbox and Passwordbox.
        /// </summary>
        public Visibility PasswordTxtVisibility { get; set; } = Visibility.Hidden;
        /// <summary>
        /// Property to binding DataGrid.
        /// </summary>
        public ObservableCollection<Users> UserDto
        {
            get { return userDto; }
            // Callers such as DeleteRecords, OnCheckAllUsers, ShowPasswordDialog and CancelWindow
            // replace the whole collection, so this notification is what makes the grid rebind to
            // the new instance.
            set
            {
                userDto = value;
                RaisePropertyChanged(nameof(UserDto));
            }
        }
        /// <summary>
        /// Property to check checkbox in datagrid.
        /// </summary>
        public bool? IsAllSelected
        {
            get { return isAllSelected; }
            set
            {
                Set(ref isAllSelected, value);
                RaisePropertyChanged(nameof(IsAllSelected));
            }
        }
        /// <summary>
        /// Property to check individual checkbox in datagrid.
        /// </summary>
        public bool IsChecked
        {
            get
            {
                return isChecked;
            }
            set
            {
                isChecked = value;
                RaisePropertyChanged(nameof(IsChecked));
            }
        }
        /// <summary>
        /// Property to bind UserName Textbox.
        /// </summary>
        public string UserName
        {
            get
            {
                return userName;
            }
            set
            {
                userName = value;
                RaisePropertyChanged(nameof(UserName));
            }

        }
        /// <summary>
        /// Property to set Enum value to toggle TogBtn
        /// </summary>
        public UserGroup userGroup { get; set; }
        /// <summary>
        /// Property to bind Enable User Login Checkbox .
        /// </summary>
        public bool EnableUserLogin
        {
            get => ObjSettingUserMgt.EnableUserLogin;
            set
            {
                // Returns early when nothing changes, so the reset cascade below runs only on a
                // true-to-false transition.
                if (value == ObjSettingUserMgt.EnableUserLogin)
                    return;
                // Raises no PropertyChanged. UpdateAllProperties and the view rely on explicit
                // notifications elsewhere.
                ObjSettingUserMgt.EnableUserLogin = value;
                // Turning login off clears the PDF flag and disables both row buttons. It then
                // sets IsAllSelected to false before OnCheckAllUsers, because that method copies
                // IsAllSelected into every rebuilt row. Example: with 3 rows and 2 checked, all 3
                // come back unchecked and the checked count is 0.
                if (!ObjSettingUserMgt.EnableUserLogin)
                {
                    InsertUserNameonPDFReport = false;
                    IsEnabledDeleteButton = false;
                    IsEbabledChangePasswordButton = false;
                    IsAllSelected = false;
                    OnCheckAllUsers();
                }
            }
        }
        /// <summary>
        /// Property to bind Insert UserName on Report pdf.
        /// </summary>
        public bool InsertUserNameonPDFReport
        {
            get => ObjSettingUserMgt.InsertUserNameonPDFReport;
            set
            {
                // Same early return as EnableUserLogin, but this setter does raise its own
                // notification.
                if (value == ObjSettingUserMgt.InsertUserNameonPDFReport)
                    return;
                ObjSettingUserMgt.InsertUserNameonPDFReport = value;
                RaisePropertyChanged(nameof(InsertUserNameonPDFReport));
            }
        }
        /// <summary>
        /// Property to enable/disable ChangePassword Button in UI.
        /// </summary>
        public bool IsEbabledChangePasswordButton
        {
            get { return isEbabledChangePasswordButton; }
            set
            {
                Set(ref isEbabledChangePasswordButton, value);
                RaisePropertyChanged(nameof(IsEbabledChangePasswordButton));
            }
        }

        /// <summary>
        /// Property to enable/disable delete Button in UI.
        /// </summary>
        public bool IsEnabledDeleteButton
        {
            get { return isEnableddeleteButton; }
            set
            {
                Set(ref isEnableddeleteButton, value);
                RaisePropertyChanged(nameof(IsEnabledDeleteButton));
            }
        }
        /// <summary>
        /// Property to show "*******" string in Password field.
        /// </summary>
        public bool PasswordExtra
        {
            // Always returns false.
            get
            {
                return false;
            }
        }


        /// <summary>
        /// Set by ShowSelectedRecord without change notification. It stays at its last value after
        /// the selection is cleared.
        /// </summary>
        public byte[] OldPassword
        {
            get
            {
                return oldPassword;
            }

            set
            {
                oldPassword = value;
            }
        }

        /// <summary>
        /// Property to bind passwordbox visibility.
        /// </summary>
        public Visibility PasswordVisibility { get; set; }
        /// <summary>
        /// Property to show selected username for change password purpose.
        /// </summary>
        public string SelectedUsername { get; set; }

        /// <summary>
        /// Property to enable/disable AddButton.
        /// </summary>
        public bool IsEnabledAddButton
        {
            get { return isEnabledAddButton; }
            set
            {
                isEnabledAddButton = value;
                RaisePropertyChanged(nameof(IsEnabledAddButton));
            }
        }

        #endregion

        /// <summary>
        /// Built once from CommonUtilityData.PasswordPattern. AddUser applies it only after the
        /// 8-to-16 length check has passed.
        /// </summary>
        Regex regex = new Regex(CommonUtilityData.PasswordPattern);

        #region Commands methods
        private void RaisePreviewKeyDown(KeyEventArgs obj)
        {
            // Only Return is handled. Any other key passes through with no effect.
            if (obj.Key == Key.Return)
            {
                OnOK();
            }
        }

        /// <summary>
        /// To get Username from Textbox.
        /// </summary>
        /// <param name="obj"></param>
        private void UserNameChanged(TextBox obj)
        {
            // Runs on each text change, so UserName always mirrors the TextBox content that
            // AddUser validates.
            this.UserName = obj.Text;

        }
        /// <summary>
        /// To show selected user password in changepassword login view.
        /// </summary>
        /// <param name="obj"></param>
        private void ShowSelectedRecord(Users obj)
        {
            // The grid passes null when the selection is cleared. OldPassword then keeps the
            // previous row's value.
            if (obj != null)
            {

                OldPassword = obj.Password;
            }
        }
        /// <summary>
        /// To show the change password dialog for the selected user.
        /// </summary>
        /// <param name="obj"></param>
        private void ShowPasswordDialog(object obj)
        {
            try
            {
                var dat = obj as DataGrid;
                // Captured before the nested dialog opens so the same row can be reselected
                // afterwards.
                int selectedRowIndex = dat.SelectedIndex;
                if (dat != null)
                {

                    // Reads the collection through the grid's DataContext, which must be this view
                    // model or the cast yields null.
                    ObservableCollection<Users> myData = (dat.DataContext as UserManagementSettingsViewModel).UserDto;

                    // More than one checked row and zero checked rows both show the
                    // single-selection warning. Only exactly one checked row opens the dialog.
                    if (myData.Where(x => x.IsChecked).ToList().Count > 1)
                    {
                        dialogService.ShowMessageBox(MelbeFen.Properties.Resources.SingleUserSelectionMessage, MessageTypes.Warning);
                      
                    }
                    else if (myData.Where(x => x.IsChecked).ToList().Count == 1)
                    {
                        // Each value falls back to the first grid row when the field set by
                        // OnCheckUser or ShowSelectedRecord has not been filled yet.
                        var user = SelectedUsername == null ? myData.FirstOrDefault().UserName : SelectedUsername;
                        var myId = UserId == Guid.Empty ? myData.FirstOrDefault().UserId : UserId;
                        var password = OldPassword == null ? myData.FirstOrDefault().Password : OldPassword;
                        string decryptedPassword = string.Empty;
                        if (!string.IsNullOrEmpty(user))
                        {
                            if (password != null)
                            {
                                // The key and IV come from the same resources and encoding that
                                // AddUser uses to encrypt, so the stored bytes decrypt with the
                                // same parameters.
                                string pwKey = MelbeFen.Properties.Resources.PasswordKEY;
                                byte[] Key = utf8.GetBytes(pwKey);

                                string pwIV = MelbeFen.Properties.Resources.PasswordIV;
                                byte[] IV = utf8.GetBytes(pwIV);
                                decryptedPassword = CommonUtilityFunctions.DecryptStringFromBytes(password, Key, IV);
                            }

                        }
                        if (!string.IsNullOrEmpty(user))
                        {
                            DialogService passwordDialogService = new DialogService();
                            // The child view model receives the current UserDto. After ShowDialog,
                            // its UserMgtUserDto becomes this grid's collection, so edits made
                            // there show up here.
                            ChangePasswordViewModel changePasswordViewModel = new ChangePasswordViewModel(passwordDialogService, UserDto) { UserName = user, UserId = myId };
                            ((ICustomDialogService)passwordDialogService).ShowDialog(typeof(ChangePasswordView), changePasswordViewModel);
                            UserDto = changePasswordViewModel.UserMgtUserDto;
                            // Restores the row selection and asks the view, through the Messenger
                            // token "FocusGrid", to refocus the grid, but only if the grid still
                            // holds focus.
                            if (dat.IsFocused)
                            {
                                dat.SelectedIndex = selectedRowIndex;
                                Messenger.Default.Send("focus", "FocusGrid");
                            }
                        }
                    }
                    else
                    {
                        dialogService.ShowMessageBox(MelbeFen.Properties.Resources.SingleUserSelectionMessage, MessageTypes.Warning);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and swallowed, so the user sees no dialog and gets no
                // error message.
                Logger.Logger.Log(ex);
            }

        }
        /// <summary>
        /// To restore default settings on clicking of defaultsettings Button.
        /// </summary>
        /// <param name="obj"></param>
        private async void RestoreDefault(object obj)
        {
            // The command parameter must be the view's PasswordBox, because it is cleared directly
            // on confirmation.
            PasswordBox password = obj as PasswordBox;
            try
            {
                // Sends a start-of-operation notification under CommonUtilityData.TokenLogManager
                // for whatever log listener is registered.
                Messenger.Default.Send(new NotificationMessage<string>("SettingViewModel : RestoreDefault : Start", string.Empty), CommonUtilityData.TokenLogManager);
                // Nothing is reset unless the user answers yes.
                bool result = await dialogService.ShowYesNoMessagBox(MelbeFen.Properties.Resources.UserManagementSettings_InfoMsg, MessageTypes.Warning);
                if (result)
                {
                    // Resets the flags and input fields, then empties the same UserDto instance
                    // and the PasswordBox. Nothing is saved here; saving still needs OK.
                    UpdateAllProperties();
                    UserDto.Clear();
                    password.Clear();
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// To Trigger on clicking of OKButton and save user data in toolusersettingdata class.
        /// </summary>

        private void OnOK()
        {
            try
            {
                // With an empty grid and login off, this branch saves an empty user list, because
                // the loop below has no rows to copy. Every other case goes through the checks in
                // the else branch.
                if (UserDto.Count == 0 && !EnableUserLogin)
                {
                    //Get the all users in datagrid and enablelogin & insertusernamepdf report toggle button values
                    ToolUserSettingData.UserMgt.Users = new ObservableCollection<Configuration.Users>();
                    foreach (var item in UserDto)
                    {
                        Configuration.Users users = new Configuration.Users
                        {
                            UserId = item.UserId,
                            UserName = item.UserName,
                            Password = item.Password,
                            UserGroup = item.UserGroup
                        };
                        ToolUserSettingData.UserMgt.Users.Add(users);
                    }
                    // Both flags come from ObjSettingUserMgt, the backing store of the bound
                    // EnableUserLogin and InsertUserNameonPDFReport properties.
                    ToolUserSettingData.UserMgt.EnableUserLogin = ObjSettingUserMgt.EnableUserLogin;
                    ToolUserSettingData.UserMgt.InsertUsernameonPDFReport = ObjSettingUserMgt.InsertUserNameonPDFReport;
                    // The in-memory store is already updated before the file write.
                    // SaveUserMgtSettingData handles its own errors, so the dialog closes even
                    // when the file is missing.
                    SaveUserMgtSettingData();
                    dialogService.CloseDialog();
                }
                else
                {
                    // Example: two rows, both in the user group, with login on show
                    // EnableUserLoginMsg and save nothing; the same rows with login off are saved.
                    // An empty grid with login on reaches the message at the end of this branch.
                    if (UserDto.Count > 0)
                    {

                        // Admin rows are detected by comparing against the localized admin string,
                        // the same value AddUser and LoadData write into UserGroup.
                        var hasAdminUser = UserDto.Any(x => x.UserGroup == MelbeFen.Properties.Resources.EnumUserGroupAdmin);
                        if (!hasAdminUser && EnableUserLogin)
                        {
                            dialogService.ShowMessageBox(MelbeFen.Properties.Resources.EnableUserLoginMsg, MessageTypes.Information);
                        }
                        else
                        {
                            //Get the all users in datagrid and enablelogin & insertusernamepdf report toggle button values
                            ToolUserSettingData.UserMgt.Users = new ObservableCollection<Configuration.Users>();
                            foreach (var item in UserDto)
                            {
                                Configuration.Users users = new Configuration.Users
                                {
                                    UserId = item.UserId,
                                    UserName = item.UserName,
                                    Password = item.Password,
                                    UserGroup = item.UserGroup
                                };
                                ToolUserSettingData.UserMgt.Users.Add(users);
                            }
                            ToolUserSettingData.UserMgt.EnableUserLogin = ObjSettingUserMgt.EnableUserLogin;
                            ToolUserSettingData.UserMgt.InsertUsernameonPDFReport = ObjSettingUserMgt.InsertUserNameonPDFReport;
                            SaveUserMgtSettingData();
                            dialogService.CloseDialog();
                        }
                    }
                    else
                    {
                        dialogService.ShowMessageBox(MelbeFen.Properties.Resources.EnableUserLoginMsg, MessageTypes.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// To add username, password, enablelogin & login rights user in datagrid on add button.
        /// </summary>
        /// <param name="obj"></param>
        private void AddUser(object obj)
        {
            // Checks run in a fixed order: empty name, duplicate name, name length, empty
            // password, password length, pattern, then group. The first failure shows its message
            // and returns without changing the grid.
            PasswordBox password = obj as PasswordBox;
            try
            {
                var newGuid = Guid.NewGuid();

                // UserName is non-empty from here on, so the ?. operators below always yield a
                // length.
                if (string.IsNullOrEmpty(UserName))
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.UserNameEmptyMessage, MessageTypes.Information);
                    return;
                }
                // Names are compared trimmed and case-insensitively, so " Bob" duplicates "bob".
                // Each existing row must have a non-null UserName, otherwise Trim throws and the
                // outer catch logs it.
                if (UserDto.Any(x => x.UserName.Trim().ToLower() == UserName.Trim().ToLower()))
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.DuplicateUserName, MessageTypes.Information);
                    return;
                }
                // Length is measured on the untrimmed name. Example: "a" (1) and a 17-character
                // name are rejected, while " ab" (3) passes.
                if (UserName?.Length < 2 || UserName?.Length > 16)
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.UserNameMinMaxLength, MessageTypes.Information);
                    return;
                }
                if (string.IsNullOrEmpty(Password))
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.PasswordEmptyMessage, MessageTypes.Information);
                    return;
                }
                // Example: a 7-character password fails here with the same message as a pattern
                // mismatch, so the user cannot tell which rule failed.
                if (Password?.Length < 8 || Password?.Length > 16)
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.PasswordValidation_ErrMsg, MessageTypes.Information);
                    return;
                }
                // Only reached for passwords of 8 to 16 characters.
                if (!regex.IsMatch(Password))
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.PasswordValidation_ErrMsg, MessageTypes.Information);
                    return;
                }
                // None means no group has been chosen in the view.
                if (userGroup == UserGroup.None)
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.UserGroupSelectionMessage, MessageTypes.Information);
                    return;
                }
                // A failed encryption is logged here instead of aborting, so the row below is
                // still built.
                try
                {
                    string pwKey = MelbeFen.Properties.Resources.PasswordKEY;
                    byte[] Key = utf8.GetBytes(pwKey);

                    string pwIV = MelbeFen.Properties.Resources.PasswordIV;
                    byte[] IV = utf8.GetBytes(pwIV);
                    encrypted = CommonUtilityFunctions.EncryptStringToBytes(Password, Key, IV);
                }
                catch (Exception ex)
                {
                    Logger.Logger.Log(ex);
                }
                // UserGroup stores the localized display string, not the enum, so OnOK and
                // LoadData compare strings.
                Users UserCollection = new Users
                {
                    UserId = newGuid,
                    UserName = UserName,
                    Password = encrypted,
                    UserGroup = userGroup == UserGroup.Admin ? MelbeFen.Properties.Resources.EnumUserGroupAdmin : MelbeFen.Properties.Resources.EnumuserGroupUser
                };

                // Caps the grid at 10 rows. Example: at 9 rows an add gives 10 and disables the
                // Add button; at 10 the new row is dropped but the inputs are still cleared below.
                if (UserDto.Count < 10)
                {
                    UserDto.Add(UserCollection);
                    if (UserDto.Count == 10)
                    {
                        IsEnabledAddButton = false;
                    }
                }
                // Password is only a copy of the PasswordBox content, so the box has to be cleared
                // on its own as well.
                UserName = null;
                Password = null;
                password.Clear();
                IsAllSelected = false;
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }


        /// <summary>
        /// To Load user data.
        /// </summary>
        public void LoadData()
        {

            // Clears the existing instance rather than replacing it, so the bound collection stays
            // the same object.
            if (UserDto != null)
            {
                UserDto.Clear();
            }
            // Assigned before any rows are copied, so if this takes the setter's false branch,
            // OnCheckAllUsers runs over the empty UserDto.
            EnableUserLogin = ToolUserSettingData.UserMgt.EnableUserLogin;
            InsertUserNameonPDFReport = ToolUserSettingData.UserMgt.InsertUsernameonPDFReport;
            foreach (var item in ToolUserSettingData.UserMgt.Users)
            {
                Users UserCollection = new Users
                {
                    UserId = item.UserId,
                    UserName = item.UserName,
                    Password = item.Password
                };
                // Either of the two literal admin spellings maps to the current localized admin
                // string; any other stored value becomes the user string.
                UserCollection.UserGroup = item.UserGroup == "Admin" || item.UserGroup == "管理者" ? MelbeFen.Properties.Resources.EnumUserGroupAdmin : MelbeFen.Properties.Resources.EnumuserGroupUser;
                // IsAllSelected is false after the constructor, so rows load unchecked at startup.
                UserCollection.IsChecked = IsAllSelected == true ? true : false;
                UserDto.Add(UserCollection);
            }
            // The select-all checkbox is only usable when there is at least one row.
            if (UserDto.Count > 0)
            {
                IsEnabledSelectAllCheckBox = true;

            }
            else
            {
                IsEnabledSelectAllCheckBox = false;
            }
            // Mirrors the 10-row cap in AddUser: exactly 10 loaded rows disable Add.
            if (UserDto.Count == 10)
            {
                IsEnabledAddButton = false;
            }
            else
            {
                IsEnabledAddButton = true;
            }
        }
        /// <summary>
        /// To delete the selected record from datagrid.
        /// </summary>
        /// <param name="obj"></param>
        private async void DeleteRecords(object obj)
        {
            // Acts only when OnCheckUser or OnCheckAllUsers has found at least one checked row and
            // enabled Delete.
            if (IsEnabledDeleteButton)
            {
                DataGrid datagrid = obj as DataGrid;
                ObservableCollection<Users> allUserRecords = (datagrid.DataContext as UserManagementSettingsViewModel).UserDto;
                if (allUserRecords.Any(x => x.IsChecked))
                {
                    var selectedData = allUserRecords.Where(x => x.IsChecked).ToList();
                    if (selectedData.Count <= 0)
                    {
                        await dialogService.ShowOKCancelMessageBox1(MelbeFen.Properties.Resources.SelectOneOrMoreRecordsToDelete, MessageTypes.Information);
                        return;
                    }
                    bool result1 = await dialogService.ShowYesNoMessagBox(MelbeFen.Properties.Resources.DeleteuserConfirmationMessage, MessageTypes.Warning);
                    if (result1)
                    {
                        // Builds a copy without the checked rows, removing them by reference, and
                        // then installs it as a new collection.
                        List<Users> givenList = allUserRecords.ToList();
                        var recordtoremove = givenList.Where(x => x.IsChecked).ToList();                //selected record
                        foreach (var item in recordtoremove)
                        {
                            givenList.Remove(item);
                        }
                        // Example: 10 rows with 3 checked leave 7 rows, re-enable Add, and disable
                        // Delete and Change Password because no row is checked any more.
                        UserDto = new ObservableCollection<Users>(givenList);
                        IsAllSelected = false;

                        if (UserDto.Count > 0)
                        {
                            IsEnabledSelectAllCheckBox = true;

                        }
                        else
                        {
                            IsEnabledSelectAllCheckBox = false;
                        }
                        if (UserDto.Count < 10)
                        {
                            IsEnabledAddButton = true;
                        }

                        IsEnabledDeleteButton = false;
                        IsEbabledChangePasswordButton = false;
                    }
                    else
                    {
                        // When the user declines, the rows stay and focus goes back to the grid if
                        // it still has it.
                        if (datagrid.IsFocused)
                        {
                            Messenger.Default.Send("focus", "FocusGrid");
                        }
                    }

                }
            }

        }
        /// <summary>
        /// To reset the all properties.
        /// </summary>
        private void UpdateAllProperties()
        {
            try
            {
                // The EnableUserLogin setter raises no notification, so the RaisePropertyChanged
                // calls below are needed to refresh the view.
                EnableUserLogin = false;
                InsertUserNameonPDFReport = false;
                userGroup = UserGroup.Admin;
                UserName = string.Empty;
                Password = null;
                // All four notifications are raised after the values are set, so the view reads
                // the reset state.
                RaisePropertyChanged(nameof(EnableUserLogin));
                RaisePropertyChanged(nameof(InsertUserNameonPDFReport));
                RaisePropertyChanged(nameof(userGroup));
                RaisePropertyChanged(nameof(UserName));
                RaisePropertyChanged("pass");

            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// To show and hide password in visible and hiddenmode.
        /// </summary>
        private void ShowPassword()
        {
            // Toggles between the plain text box and the masked PasswordBox; PasswordVisibility is
            // always the opposite of PasswordTxtVisibility.
            var pwd = PasswordTxtVisibility;
            if (pwd == Visibility.Visible)
            {
                PasswordTxtVisibility = Visibility.Hidden;
                PasswordVisibility = Visibility.Visible;
            }
            else
            {
                // Password raises no notification itself, so this refresh runs before the text box
                // becomes visible to make it show the current value.
                RaisePropertyChanged(nameof(Password));
                PasswordTxtVisibility = Visibility.Visible;
                PasswordVisibility = Visibility.Hidden;
            }
            RaisePropertyChanged(nameof(PasswordTxtVisibility));
            RaisePropertyChanged(nameof(PasswordVisibility));
        }

        private void ShowPasswordBx()
        {
            // Unlike ShowPassword, this always returns to the masked box no matter what the
            // current state is.
            PasswordTxtVisibility = Visibility.Hidden;
            PasswordVisibility = Visibility.Visible;
            RaisePropertyChanged(nameof(PasswordTxtVisibility));
            RaisePropertyChanged(nameof(PasswordVisibility));
            
             
            
        }

            /// <summary>
            /// To bind password in changepassword login alone.
            /// </summary>
            /// <param name="obj"></param>
            private void PasswordChanged(PasswordBox obj)
        {
            // Runs on every change in the box, so Password always holds what AddUser will
            // validate.
            this.Password = obj.Password;
        }
        /// <summary>
        /// To select all users in datagrid while check all checkbox in datagrid.
        /// </summary>
        private void OnCheckAllUsers()
        {
            // Rebuilds each row as a new Users object whose IsChecked copies IsAllSelected, then
            // installs the new collection so the grid redraws every checkbox.
            var previousUsers = UserDto;
            UserDto = new ObservableCollection<Users>();

            foreach (var item in previousUsers)
            {
                Users UserCollection = new Users
                {
                    UserId = item.UserId,
                    UserName = item.UserName,
                    Password = item.Password,
                    UserGroup = item.UserGroup,
                    IsChecked = IsAllSelected == true ? true : false
                };

                UserDto.Add(UserCollection);
            }
            // Set to true whatever the outcome of the count below.
            IsChecked = true;
            IsEbabledChangePasswordButton = false;
            // Zero checked rows disable Delete and clear the header; one or more enable Delete.
            // Example: a single row checked through the header enables both buttons, while three
            // rows enable Delete only.
            var item1 = UserDto.Where(x => x.IsChecked).Count();
            if (item1 == 0)
            {
                IsEnabledDeleteButton = false;
                IsAllSelected = false;
            }
            else IsEnabledDeleteButton = true;
            // SelectedUsername and UserId are not updated here, so ShowPasswordDialog uses earlier
            // values or the first row.
            if (item1 == 1)
            {
                IsEbabledChangePasswordButton = true;
            }
        }
        /// <summary>
        /// To select individual users from Checkbox datagrid.
        /// </summary>
        private void OnCheckUser()
        {
            // Enumerable.All is true for an empty grid, so with no rows the header becomes
            // checked.
            if (UserDto.All(x => x.IsChecked))
            {
                IsAllSelected = true;
            }
            else if (UserDto.All(x => !x.IsChecked))
            {
                IsAllSelected = false;
            }
            else
            {
                IsAllSelected = false;
            }
            // Exactly one checked row records that row's name and id for ShowPasswordDialog and
            // enables Change Password; any other count disables it.
            var count = UserDto.Where(x => x.IsChecked).Count();
            if (count == 1)
            {
                IsEbabledChangePasswordButton = true;
                SelectedUsername = UserDto.Where(x => x.IsChecked).FirstOrDefault().UserName;
                UserId = UserDto.Where(x => x.IsChecked).FirstOrDefault().UserId;
            }
            else
            {
                IsEbabledChangePasswordButton = false;
            }
            if (count == 0)
            {
                IsEnabledDeleteButton = false;
            }
            else IsEnabledDeleteButton = true;
        }
        /// <summary>
        /// To close window on clicking of Canel Cross button.
        /// </summary>
        private void CancelWindow()
        {
            // Resets the flags and collections without saving. ToolUserSettingData keeps its last
            // saved state, so the next LoadData shows that state again.
            EnableUserLogin = false;
            InsertUserNameonPDFReport = false;
            ObjSettingUserMgt.Users = new ObservableCollection<Users>();
            UserDto = new ObservableCollection<Users>();

            dialogService.CloseDialog();
        }

        /// <summary>
        /// To clear password box.
        /// </summary>
        /// <param name="obj"></param>
        private void ClearPassword(object obj)
        {
            var passwordBox = obj as PasswordBox;
            // Only clears the inputs while login is off. With login on the parameter is ignored
            // and nothing changes.
            if (!EnableUserLogin)
            {
                passwordBox.Clear();
                this.UserName = string.Empty;
                userGroup = UserGroup.Admin;

                RaisePropertyChanged(nameof(UserName));
                RaisePropertyChanged(nameof(userGroup));
            }
        }
        /// <summary>
        /// To focus the first row of the datagrid.
        /// </summary>
        /// <param name="obj"></param>
        private void shortCutCommand(object obj)
        {
            DataGrid grid = obj as DataGrid;
            // The parameter must be a DataGrid. An empty grid is left alone; otherwise the first
            // row is selected and put in edit mode, and keyboard focus moves to the first element
            // inside the focused control.
            if (grid.Items.Count > 0)
            {
                grid.SelectedIndex = 0;
                grid.Focus();
                grid.BeginEdit();
                (Keyboard.FocusedElement as UIElement).MoveFocus(new System.Windows.Input.TraversalRequest(FocusNavigationDirection.First));
            }
        }

        #endregion
        #region SaveData To File
        /// <summary>
        /// To save setting data in Toolsetting file.
        /// </summary>
        private void SaveUserMgtSettingData()
        {
            try
            {
                // Only an existing file is overwritten. If the path does not exist, a message is
                // shown and no file is created.
                if (System.IO.File.Exists(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile))
                {
                    // Converts the shared store into Model.UserManagement so it can be serialized
                    // with the same fields OnOK copied.
                    var us = new Model.UserManagement();
                    us.EnableUserLogin = ToolUserSettingData.UserMgt.EnableUserLogin;
                    us.InsertUserNameonPDFReport = ToolUserSettingData.UserMgt.InsertUsernameonPDFReport;
                    foreach (var item in ToolUserSettingData.UserMgt.Users)
                    {
                        Model.User user = new Model.User
                        {
                            UserId = item.UserId,
                            UserName = item.UserName,
                            Password = item.Password,
                            UserGroup = item.UserGroup
                        };
                        us.Users.Add(user);
                    }
                    // The file is written under ProgramDataPath, so access can be denied; that
                    // case is reported by the handler below.
                    us.Serialize(CommonUtilityData.ProgramDataPath + CommonUtilityData.UserSettingFolderPath + CommonUtilityData.UserManagementFile);
                }
                else
                {
                    dialogService.ShowMessageBox(MelbeFen.Properties.Resources.ToolSettingFileErrMsg, MessageTypes.Information);
                }
            }
            catch (UnauthorizedAccessException)
            {
                // Access denial gets the same message as a missing file. Any other exception is
                // only logged.
                dialogService.ShowMessageBox(MelbeFen.Properties.Resources.ToolSettingFileErrMsg, MessageTypes.Information);
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        #endregion
        /// <summary>
        /// Returns the same dictionary built in the constructor on every read.
        /// </summary>
        public Dictionary<UserGroup, string> UserGroups
        {
            get
            {
                return _userGroup;
            }
        }
        /// <summary>
        /// Holds only Admin and User. UserGroup.None has no entry, which matches AddUser treating
        /// None as "no group chosen".
        /// </summary>
        private Dictionary<UserGroup, string> getUserGroup()
        {


            return new Dictionary<UserGroup, string>()
            {
                { UserGroup.Admin, MelbeFen.Properties.Resources.EnumUserGroupAdmin },
                { UserGroup.User, MelbeFen.Properties.Resources.EnumuserGroupUser},

            };

        }

    }
}
