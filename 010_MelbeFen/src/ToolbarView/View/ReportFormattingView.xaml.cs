#region Directives
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using MelbeFen.ToolbarView.ViewModel;
#endregion

namespace MelbeFen.ToolbarView.View
{
    /// <summary>
    /// Interaction logic for ReportFormattingView.xaml
    /// </summary>
    public partial class ReportFormattingView : Window
    {
        #region Constructor
        /// <summary>
        /// To initialize the instance of ReportFormattingView
        /// </summary>
        /// <param name="reportFormattingViewModel"></param>
        public ReportFormattingView(ReportFormattingViewModel reportFormattingViewModel)
        {
            InitializeComponent();     
            this.DataContext = reportFormattingViewModel;
        }
        #endregion

        #region Reportformatting Functions

        private void RowListView_OnRequestBringIntoView(object sender, RequestBringIntoViewEventArgs e)
        {
        }

        /// <summary>
        /// To handle the space bar event for file colums selection 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void columnslection_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // If the DataContext is not a ReportFormattingViewModel, this is null, and the
                // SelFileType access below throws. The catch block then logs that exception.
                ReportFormattingViewModel ViewModel = this.DataContext as ReportFormattingViewModel;
                if (e.Key == Key.Space)
                {
                    // The handler is attached through the ListBoxItem container style, so sender
                    // is expected to be the item container rather than the ListBox.
                    Type type = sender.GetType();
                    if (type != null && type == typeof(ListBoxItem))
                    {
                        ListBoxItem item = sender as ListBoxItem;
                        if (item != null)
                        {
                            ColumnViewModel colDetails = item.DataContext as ColumnViewModel;
                            if (colDetails != null)
                            {
                                // Each file type has one column that Space never toggles: ERROR_NO
                                // for error files, COMMENT for warning files, and NO for CSV
                                // files. Any other file type toggles nothing. Keep this list in
                                // step with the mouse handler below.
                                if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.ErrorFile) //For Error File - Exceptional handling for NO
                                {
                                    if (colDetails.Name != "ERROR_NO")
                                    {
                                        colDetails.Include = !colDetails.Include;
                                    }
                                }
                                else if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.WarningFile) //For Warning file
                                {
                                    //Exceptional Handling for Warning Comments
                                    if (colDetails.Name != "COMMENT")
                                    {
                                        colDetails.Include = !colDetails.Include;
                                    }
                                }
                                else if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.CSVFile) //For CSV file
                                {
                                    if (colDetails.Name != "NO")
                                    {
                                        colDetails.Include = !colDetails.Include;
                                    }
                                }
                            }
                        }
                    }
                }

            }
            catch(Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// To handle the Navigation short cut keys for buttons
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Button_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Alt combinations arrive as Key.System, so the real key is taken from SystemKey.
                Key actualkey = ((e.Key == Key.System) ? e.SystemKey : e.Key);
                if (actualkey == Key.Right || actualkey == Key.Down ||
                    actualkey == Key.Left || actualkey == Key.Up)
                {
                    // Arrow keys are swallowed on the buttons so that they do not move focus
                    // between controls; navigation stays on Tab and the shortcut keys.
                    e.Handled = true;
                }
            }
            catch(Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// Find a child control of a certain type, optionally by name, down the visual tree.
        /// </summary>
        /// <typeparam name="T">The type of the queried item.</typeparam>
        /// <param name="parent">The item that defines the root of the search (doesn't show up in the result).</param>
        /// <param name="childName">The name of the queried item, or empty for any item of the type.</param>
        /// <returns>The first queried item or null if no matching item is found.</returns>
        public T FindChild<T>(DependencyObject parent, string childName) where T : DependencyObject
        {
            // This is a depth-first search in visual-tree order, and it returns the first match.
            if (parent == null) return null;
            T foundChild = null;
            int childrenCount = VisualTreeHelper.GetChildrenCount(parent);
            for (int i = 0; i < childrenCount; i++)
            {
                var child = VisualTreeHelper.GetChild(parent, i);
                var childType = child as T;
                // Only children that are not of type T are searched further down. A T-typed child
                // with a different name is skipped together with its whole subtree.
                if (childType == null)
                {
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
                }
                else
                {
                    foundChild = (T)child;
                    break;
                }
            }
            return foundChild;
        }
        /// <summary>
        /// To handle Item select from Columns
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ListBoxItem_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            try
            {
                ReportFormattingViewModel ViewModel = this.DataContext as ReportFormattingViewModel;
                Type type = sender.GetType();
                if (type != null && type == typeof(ListBoxItem))
                {
                    ListBoxItem item = sender as ListBoxItem;
                    if (item != null)
                    {
                        ColumnViewModel colDetails = item.DataContext as ColumnViewModel;
                        if (colDetails != null)
                        {
                            if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.ErrorFile) //For Error File - Exceptional handling for NO
                            {
                                if (colDetails.Name != "ERROR_NO")
                                {
                                    colDetails.Include = !colDetails.Include;
                                }
                            }
                            else if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.WarningFile) //For Warning file
                            {
                                //Exceptional Handling for Warning Comments
                                if (colDetails.Name != "COMMENT")
                                {
                                    colDetails.Include = !colDetails.Include;
                                }
                            }
                            else if (ViewModel.SelFileType == Utilities.ReportFormattingFileTypes.CSVFile) //For CSV file
                            {
                                if (colDetails.Name != "NO")
                                {
                                    colDetails.Include = !colDetails.Include;
                                }
                            }
                        }
                        // Focus is moved to the clicked item so that a later Space press acts on
                        // that same item. This happens even when the column is exempt from
                        // toggling.
                        item.Focus();
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        /// <summary>
        /// To scroll the first item of ListView
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FileType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // After the file type changes, the list is scrolled back to the first column. The
            // check guards against an empty list, where Items[0] would throw.
            if (ColumnList.Items.Count > 0)
            {
                ColumnList.ScrollIntoView(ColumnList.Items[0]);
            }
        }
        #endregion
    }
}
