/*
 * Code-behind for a user-management settings view that filters user-name input, keeps the Add
 * button's enabled state in step with the name, password and user count, and redirects Tab and
 * Shift+Tab focus between the buttons, the user grid and the PDF-report check box. The constructor
 * binds the supplied view model and wires the paste filter and a messenger listener. The listener
 * later focuses the grid and a row through the static visual-tree helpers. Key, focus and text
 * handlers are attached from the XAML and read and change the same named controls, so their
 * results depend on which buttons are currently enabled.
 */
#region

using System;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using GalaSoft.MvvmLight.Messaging;
using Model.UserManager.Dto_s;
using MelbeFen.UserManagement.ViewModel;
using Utilities;

#endregion

namespace MelbeFen.UserManagement.View
{
    /// <summary>
    /// Interaction logic for UserManagementSettingsView.xaml
    /// </summary>
    public partial class UserManagementSettingsView
    {
        private int selectedIndex;

        private bool previousSelection;

        public UserManagementSettingsView(UserManagementSettingsViewModel userMgtViewModel)
        {
            InitializeComponent();
            DataContext = userMgtViewModel;
            // Disable IME
            InputMethod.SetIsInputMethodEnabled(txtUserName, false);
            // Removing the handler before adding it leaves exactly one paste filter registered on
            // the text box, even if one was already attached.
            DataObject.RemovePastingHandler(txtUserName, DenyNonDecimalFromClipboad);
            DataObject.AddPastingHandler(txtUserName, DenyNonDecimalFromClipboad);
            // Any string sent under the "FocusGrid" token reaches FocusGrid, but only the payload
            // "focus" has an effect.
            Messenger.Default.Register<string>(this, "FocusGrid", this.FocusGrid);
        }

        private void FocusGrid(string obj)
        {
            try
            {
                // The current row is kept if there is one, otherwise row 0 is used; on an empty
                // grid SelectRowByIndex throws for index 0 and the catch below absorbs it.
                if (obj == "focus")
                {
                    UserList.Focus();
                    UserList.BeginEdit();
                    if (UserList.SelectedIndex >= 0)
                    {
                        SelectRowByIndex(this.UserList, this.UserList.SelectedIndex);
                    }
                    else
                    {
                        SelectRowByIndex(this.UserList, 0);
                    }
                }
            }
            catch (Exception)
            {
                // ignored
            }
        }

        /// <summary>
        ///     Find a child in a visual tree
        /// </summary>
        /// <typeparam name="T">Type of child</typeparam>
        /// <param name="parent">Parent container</param>
        /// <param name="childName">Name of child, can be null</param>
        /// <returns></returns>
        public static T FindChild<T>(DependencyObject parent, string childName) where T : DependencyObject
        {
            //Check whether the dependency parent is null
            if (parent == null) return null;
            // Depth-first search: a child that is not T is searched through, a T is returned at
            // once when no name is given, and a named search returns only a T whose Name matches,
            // otherwise descending into that T as well.
            var foundChild = default(T);
            var vChildrenCount = VisualTreeHelper.GetChildrenCount(parent);
            for (var i = 0; i < vChildrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                var childType = child as T;
                if (childType == null)
                {
                    // Recursion goes child by child, so the first match in document order wins and
                    // the loop stops as soon as any branch returns one.
                    foundChild = FindChild<T>(child, childName);
                    if (foundChild != null) break;
                }
                else if (!string.IsNullOrEmpty(childName))
                {
                    var frameworkElement = child as FrameworkElement;
                    if (frameworkElement != null && frameworkElement.Name == childName)
                    {
                        foundChild = (T)child;
                        break;
                    }
                    foundChild = FindChild<T>(child, childName);
                    if (foundChild != null) break;
                }
                else
                {
                    // With a null or empty name, the first T met at any depth is the result.
                    foundChild = (T)child;
                    break;
                }
            }

            return foundChild;
        }

        #region Helper Methods

        /// <summary>
        /// Pre-order depth-first search that returns the first descendant of type T, not the object
        /// passed in, or null when none exists.
        /// </summary>
        public static T FindVisualChild<T>(DependencyObject obj) where T : DependencyObject
        {
            var vChildrenCount = VisualTreeHelper.GetChildrenCount(obj);
            for (var i = 0; i < vChildrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(obj, i);
                if (child != null && child is T)
                    return (T)child;

                var childOfChild = FindVisualChild<T>(child);
                if (childOfChild != null)
                    return childOfChild;
            }
            return null;
        }

        public static void SelectRowByIndex(DataGrid dataGrid, int rowIndex)
        {
            // The row and cell lookups below assume whole-row selection, so any other selection
            // unit is rejected up front.
            if (!dataGrid.SelectionUnit.Equals(DataGridSelectionUnit.FullRow))
                throw new ArgumentException("The SelectionUnit of the DataGrid must be set to FullRow.");

            // Valid indices run from 0 to Items.Count - 1; with 3 items, 3 or -1 throws, and with
            // no items every index throws.
            if (rowIndex < 0 || rowIndex > (dataGrid.Items.Count - 1))
                throw new ArgumentException(string.Format("{0} is an invalid row index.", rowIndex));

            var selectedItem = dataGrid.Items[rowIndex];

            dataGrid.SelectedItem = selectedItem;

            // A virtualized row that is off screen has no container yet, so the grid is scrolled
            // to the item and the lookup is tried once more.
            var row = dataGrid.ItemContainerGenerator.ContainerFromIndex(rowIndex) as DataGridRow;

            if (row == null)
            {
                dataGrid.ScrollIntoView(selectedItem);
                row = dataGrid.ItemContainerGenerator.ContainerFromIndex(rowIndex) as DataGridRow;
            }
            if (row != null)
            {
                // Focus goes to the first column's cell so keyboard navigation starts inside the
                // selected row.
                var cell = GetCell(dataGrid, row, 0);
                if (cell != null)
                {
                    cell.Focus();
                }
            }
        }

        public static DataGridCell GetCell(DataGrid dataGrid, DataGridRow rowContainer, int column)
        {
            if (rowContainer != null)
            {
                var presenter = FindVisualChild<DataGridCellsPresenter>(rowContainer);
                if (presenter == null)
                {
                    // The cells presenter exists only after the row template is applied, so a
                    // missing presenter is retried after forcing the template.
                    rowContainer.ApplyTemplate();
                    presenter = FindVisualChild<DataGridCellsPresenter>(rowContainer);
                }
                if (presenter != null)
                {
                    var cell = presenter.ItemContainerGenerator.ContainerFromIndex(column) as DataGridCell;
                    if (cell == null)
                    {
                        // Cells can be virtualized by column too, so the target column is scrolled
                        // into view before the second lookup; null comes back if it still has no
                        // container.
                        dataGrid.ScrollIntoView(rowContainer, dataGrid.Columns[column]);
                        cell = presenter.ItemContainerGenerator.ContainerFromIndex(column) as DataGridCell;
                    }
                    return cell;
                }
            }
            return null;
        }

        #endregion

        #region Methods

        private void PasswordTxt_OnTextChanged(object sender, TextChangedEventArgs e)
        {
            // Copying the plain text into the PasswordBox raises its PasswordChanged event, so the
            // Add button is re-evaluated through pwdBox_PasswordChanged.
            PasswordBx.Password = PasswordTxt.Text;
        }

        // Validating password and user name if they are null then add button will be disabled.
        private void pwdBox_PasswordChanged(object sender, RoutedEventArgs e)
        {
            // Both fields must hold a non-blank value; for example, a name with an empty password
            // keeps Add disabled.
            if (string.IsNullOrWhiteSpace(PasswordBx.Password) || string.IsNullOrWhiteSpace(txtUserName.Text))
            {
                btnAdd.IsEnabled = false;
                return;
            }
            // Ten listed users is the cap for enabling Add; at 9 users with both fields filled Add
            // is enabled, at 10 it is not.
            if (UserList.Items.Count == 10)
            {
                btnAdd.IsEnabled = false;
                return;
            }
            btnAdd.IsEnabled = true;
        }

        // This method is used to disable copy, cut and paste from right click context menu.
        private void HandleCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            if (e.Command == ApplicationCommands.Cut ||
                e.Command == ApplicationCommands.Copy ||
                e.Command == ApplicationCommands.Paste)
            {
                // Handled stops the query from routing further, so no outer binding can switch
                // these commands back on.
                e.CanExecute = false;
                e.Handled = true;
            }
        }

        private void NumberAndAlphabateValidationTextBox(object sender, TextCompositionEventArgs e)
        {
            // Typed text is rejected when it holds any character outside the bracketed class, so
            // typing '#' or '-' is blocked while 'a' or '7' goes through.
            var regex = new Regex(@"[^a-zA-Z0-9\\s]");
            e.Handled = regex.IsMatch(e.Text);
        }

        // These 3 methods are used to restrict the text box value from paste.
        private void txtUserName_TextChanged(object sender, TextChangedEventArgs e)
        {
            // The paste filter is re-attached on every change, and the remove-then-add order keeps
            // it from being registered twice.
            DataObject.RemovePastingHandler(this.txtUserName, DenyNonDecimalFromClipboad);
            DataObject.AddPastingHandler(this.txtUserName, DenyNonDecimalFromClipboad);
            var textBindingExpression = ((TextBox)sender).GetBindingExpression(TextBox.TextProperty);

            // Incase the input text contains any special chars or only the white space then set handled to true.
            if (txtUserName.Text.Any(c => !char.IsLetterOrDigit(c)) || txtUserName.Text.Any(d => char.IsWhiteSpace(d)))
            {
                e.Handled = true;
            }
            // Unlike the password handler, this check enables Add from the two fields alone and
            // does not look at the user count.
            if (!string.IsNullOrWhiteSpace(txtUserName.Text) && !string.IsNullOrWhiteSpace(PasswordBx.Password))
            {
                btnAdd.IsEnabled = true;
                return;
            }
            btnAdd.IsEnabled = false;
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
        }

        // Blocks space and backslash keys in the user name text box.
        private void txtUserName_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Space || e.Key == Key.Oem5)
            {
                e.Handled = true;
            }
        }

        // Selects the highlighted user group item when Enter is pressed.
        private void cmbUserGroup_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                var comboBox = sender as ComboBox;
                // With the drop-down open, the original source is the ComboBoxItem holding
                // keyboard focus and its DataContext is the bound item; when focus is on the box
                // itself this is null and nothing changes.
                var comboBoxItem = (e.OriginalSource as ComboBoxItem)?.DataContext;
                if (comboBoxItem != null)
                {
                    comboBox.SelectedItem = comboBoxItem;
                }
            }
        }

        // Added this method to change the default focus possition of the pass to DataGridCheckBoxColumn.
        private void btnAdd_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.None)
            {
                if (e.Key == Key.Tab)
                {
                    // The grid is focused only when Add is the last enabled button, so Tab passes
                    // over the disabled Delete and Change Password buttons.
                    if (btnDelete.IsEnabled == false && btnChangePassword.IsEnabled == false)
                    {
                        SelectAndHighlightGridRow();
                    }
                }
            }
        }

        // Added this method to change the default focus possition of the btnDelete after the btnAdd.
        private void btnDelete_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.None)
            {
                if (e.Key == Key.Tab)
                {
                    // When Change Password is disabled, Delete is the last enabled button and Tab
                    // moves into the grid.
                    if (btnChangePassword.IsEnabled == false)
                    {
                        SelectAndHighlightGridRow();
                    }

                }
            }
        }

        // Added this method to change the default focus possition of the btnChangePassword after the btnDelete.
        private void btnChangePassword_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (Keyboard.Modifiers == ModifierKeys.None)
            {
                if (e.Key == Key.Tab)
                {
                    SelectAndHighlightGridRow();
                }
            }
        }

        // Added this method to change the default focus possition of the PDFreport check box after the last row of UserList.
        private void UserList_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Shift+Tab out of the grid goes to the nearest enabled control going backwards:
            // Change Password, then Delete, then Add, and otherwise the user-group combo box.
            if (Keyboard.Modifiers == ModifierKeys.Shift)
            {
                if (e.Key == Key.Tab)
                {
                    e.Handled = true;
                    if (btnChangePassword.IsEnabled == true)
                    {
                        // Focusable is set before Focus because a non-focusable element does not
                        // accept focus.
                        btnChangePassword.Focusable = true;
                        btnChangePassword.Focus();
                    }
                    else
                    {
                        if (btnDelete.IsEnabled == true)
                        {
                            btnDelete.Focusable = true;
                            btnDelete.Focus();
                        }
                        else
                        {
                            if (btnAdd.IsEnabled == true)
                            {
                                btnAdd.Focusable = true;
                                btnAdd.Focus();
                            }
                            else
                            {
                                cmbUserGroup.Focusable = true;
                                cmbUserGroup.Focus();
                            }
                        }
                    }
                }
            }
            else
            {
                if (Keyboard.Modifiers == ModifierKeys.None)
                {
                    if (e.Key == Key.Tab)
                    {
                        // Plain Tab leaves the grid straight for the PDF-report check box instead
                        // of moving from cell to cell.
                        e.Handled = true;
                        InsertUserNameOnPDFRpt.Focusable = true;
                        InsertUserNameOnPDFRpt.Focus();
                    }
                }
            }
        }

        private void SelectAndHighlightGridRow()
        {
            UserList.Focus();
            UserList.Focusable = true;
            // Row 0 is selected only when rows exist, since on an empty grid only the grid itself
            // receives focus.
            if (UserList.Items.Count > 0)
            {
                UserList.SelectedIndex = 0;
            }
        }

        private static bool IsAllCharEnglish(string Input)
        {
            var flag = true;
            var chars = Input.ToCharArray();

            for (var i = 0; i < chars.Length; i++)
            {
                // Letter tests use Unicode categories, so accented or non-Latin letters count as
                // upper or lower case; an empty string yields true.
                if (!char.IsLower(chars[i]) && !char.IsUpper(chars[i]) && !char.IsDigit(chars[i]) && !char.IsWhiteSpace(chars[i]))
                {
                    return false;
                }
            }

            return flag;
        }

        // This method is used to limit from pasting any special char while paste the content in the text box.
        private static void DenyNonDecimalFromClipboad(object sender, DataObjectPastingEventArgs e)
        {
            var obj = e.DataObject.GetData(DataFormats.UnicodeText) as string;
            // A paste passes only if every character is a letter or digit; for example "abc12" is
            // pasted, "ab c" is cancelled by the whitespace test, and "a-b" is cancelled at the
            // first check.
            if (IsAllCharEnglish(obj))
            {
                if (obj.Any(c => !char.IsLetterOrDigit(c)))
                {
                    // CancelCommand stops the paste, so none of the clipboard text is inserted.
                    e.CancelCommand();
                    e.Handled = true;
                }
                else
                {
                    if (obj.Any(c => char.IsWhiteSpace(c)))
                    {
                        e.CancelCommand();
                        e.Handled = true;
                    }
                    else
                    {
                        e.Handled = false;
                    }
                }
            }
            else
            {
                e.CancelCommand();
                e.Handled = true;
            }
        }

        /// <summary>
        /// Window Preview key down event. Need this event to track
        /// changes at UserList once it is entered out of Section Scope.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">KeyEventArgs</param>
        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // With Alt held the key arrives as Key.System and the real key is in SystemKey.
            var key = e.Key == Key.System ? e.SystemKey : e.Key;

            if (Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
            {
                if (key == Key.Tab)
                {
                    var focusedElement = FocusManager.GetFocusedElement(this);
                    // On an empty grid Shift+Tab from the PDF-report check box is sent to the
                    // grid's header check box, which is found in the grid's visual tree by name.
                    if (focusedElement != null
                        && ((FrameworkElement)focusedElement).Name == "InsertUserNameOnPDFRpt" && !UserList.IsFocused && UserList.Items.Count <= 0)
                    {
                        var checkbox = FindChild<CheckBox>(UserList, "Headerchkbox");
                        checkbox.Focusable = true;
                        checkbox.Focus();
                        e.Handled = true;
                    }
                }
            }
        }

        private void Headerchkbox_GotFocus(object sender, RoutedEventArgs e)
        {
            if (UserList.Items.Count > 0)
            {
                // No row stays selected while the header check box has focus; leaving it selects
                // row 0 again through the LostFocus handler.
                this.UserList.SelectedIndex = -1;
            }
        }

        private void Headerchkbox_LostFocus(object sender, RoutedEventArgs e)
        {
            if (UserList.Items.Count > 0)
            {
                this.UserList.SelectedIndex = 0;
            }
        }

        private void IsChecked_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // A WPF CheckBox checks on the plus keys and unchecks on minus, so swallowing these
            // keys leaves a row check box changeable only by its usual toggle.
            if (e.Key == Key.OemPlus || e.Key == Key.OemMinus || e.Key == Key.Add)
            {
                e.Handled = true;
            }
        }

        private void Headerchkbox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // The same plus and minus keys are swallowed on the header check box, so they cannot
            // change it either.
            if (e.Key == Key.OemPlus || e.Key == Key.OemMinus || e.Key == Key.Add)
            {
                e.Handled = true;
            }
        }
        #endregion
    }
}
