/*
 * A WPF window lets the user pick a source drive and check items in a tree of menu entries, with
 * the view model passed to the constructor as its data context. Changing the drive while the tree
 * holds items asks before discarding them, and puts back the old drive if the user declines. Space
 * toggles a menu item through the view model's static CheckIfChecked. Tab from the drive-info
 * button or Shift+Tab from OK sets a flag that trvMenu_GotFocus reads and clears, so focus lands
 * on the first item after a refresh. Enter runs the view model's OK handling.
 */
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.CommunicateWithGOT.ViewModel;
using MelbeFen.Service;
using Model;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Logger;
using Utilities;

namespace MelbeFen.CommunicateWithGOT.View
{
    /// <summary>
    /// Interaction logic for ResourceDataSelectionView.xaml
    /// </summary>
    public partial class ResourceDataSelectionView : Window
    {
        #region Class Members

        /// <summary>
        /// Kept for Window_KeyDown; the same instance is the DataContext that XAML bindings resolve
        /// against.
        /// </summary>
        ResourceDataSelectionViewModel resourceDataSelectionViewModel;
        public readonly ICustomDialogService dialogService = new DialogService();
        /// <summary>
        /// Set by the PreviewKeyDown handlers of the drive-info and OK buttons, then read and
        /// cleared in trvMenu_GotFocus.
        /// </summary>
        private bool isTabPressedFromGDIButton;
        private bool isShiftTabPressedFromOKButton;
        /// <summary>
        /// True normally; set false just before the code reverts the drive selection, so the nested
        /// SelectionChanged skips the prompt.
        /// </summary>
        private bool handleComboBoxSelection = true;
        
        #endregion

        #region Constructor
        public ResourceDataSelectionView(ResourceDataSelectionViewModel ResourceDataSelectionVM) 
        {
            InitializeComponent();
            resourceDataSelectionViewModel = ResourceDataSelectionVM;
            this.DataContext = resourceDataSelectionViewModel; 
        }

        #endregion

        #region EventHandlers

        /// <summary>
        /// between each drive selection the Treeviewitems needed be cleared.
        /// </summary>
        private void cmbSourceDrive_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Nothing needs confirming when the tree is empty, so the new drive is accepted
                // without a prompt.
                if (trvMenu.Items.Count > 0)
                {
                    if (handleComboBoxSelection)
                    {
                        if (!dialogService.ShowYesNoMessag(Properties.Resources.CWGTreeViewItemsDiscardWarMsg, MessageTypes.Warning))
                        {
                            ComboBox CmbBox = (ComboBox)sender;
                            handleComboBoxSelection = false;
                            // Setting SelectedItem raises SelectionChanged again at once; with the
                            // flag false, that nested call skips the prompt and sets the flag back
                            // to true. If RemovedItems is empty, indexing it throws and the
                            // exception is only logged.
                            CmbBox.SelectedItem = e.RemovedItems[0];
                            return;
                        }
                        else
                        {
                            trvMenu.Items.Clear();                          
                            // The view model's static string is emptied along with the tree, so
                            // the discarded checks are not carried to the next drive.
                            ResourceDataSelectionViewModel.ResourceFileStringToCWGVM = String.Empty;
                        }
                    }
                    handleComboBoxSelection = true;
                }
            }
            catch (Exception ex)
            {
               Logger.Logger.Log(ex);
            }
        }

        private void trvMenu_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            try
            {              
                // With Alt held, WPF reports Key.System and puts the real key in SystemKey, so
                // each handler here unwraps it first.
                if ((e.Key == Key.System ? e.SystemKey : e.Key) == Key.Space)
                {
                    // Assumes the event came from a TreeViewItem whose DataContext is a MenuItem.
                    // Any other source fails the cast and is logged in the catch block.
                    ViewModel.MenuItem menuItem = ((ViewModel.MenuItem)((TreeViewItem)e.OriginalSource).DataContext);
                    // Both branches flip IsReallyChecked and then let CheckIfChecked react to the
                    // new state.
                    if (menuItem.IsReallyChecked)
                    {
                        menuItem.IsReallyChecked = false;
                        ResourceDataSelectionViewModel.CheckIfChecked(menuItem);
                    }
                    else
                    {
                        menuItem.IsReallyChecked = true;
                        ResourceDataSelectionViewModel.CheckIfChecked(menuItem);
                    }
                }
            }
            catch (Exception ex)
            {
               Logger.Logger.Log(ex);
            }
        }

        private void trvMenu_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                // Tab with nothing selected moves focus into the first item's container. Marking
                // the event handled stops the default Tab from leaving the tree.
                if ((key == Key.Tab) && (trvMenu.SelectedItem == null) && (trvMenu.Items.Count > 0))
                {
                    ((TreeViewItem)trvMenu.ItemContainerGenerator.ContainerFromItem(trvMenu.Items[0])).Focus();
                    e.Handled = true;
                }

                // Down is swallowed, so the arrow key does not move the selection through the
                // tree.
                if (key == Key.Down)
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
               Logger.Logger.Log(ex);
            }
        }

        private void trvMenu_GotFocus(object sender, RoutedEventArgs e)
        {
            try
            {
                // Focus is redirected only when the view model reports a refresh and focus arrived
                // by Tab from the drive-info button or by Shift+Tab from OK.
                if ((ResourceDataSelectionViewModel.isTreeViewRefreshed && isTabPressedFromGDIButton) || (ResourceDataSelectionViewModel.isTreeViewRefreshed && isShiftTabPressedFromOKButton))
                {
                    if (trvMenu.Items.Count > 0)
                    {
                       ((TreeViewItem)trvMenu.ItemContainerGenerator.ContainerFromItem(trvMenu.Items[0])).Focus();
                        ResourceDataSelectionViewModel.isTreeViewRefreshed = false;
                        isTabPressedFromGDIButton = false;
                        isShiftTabPressedFromOKButton = false;
                    }
                   
                }
                // Cleared on every focus, so a stale flag cannot redirect a later focus that
                // comes, for example, from a mouse click.
                ResourceDataSelectionViewModel.isTreeViewRefreshed = false;
                isTabPressedFromGDIButton = false;
                isShiftTabPressedFromOKButton = false;
            }
            catch (Exception ex)
            {
               Logger.Logger.Log(ex);
            }               
        }
        
        private void btnGetDriveInfo_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if ((e.Key == Key.System ? e.SystemKey : e.Key) == Key.Tab)
            {
                isTabPressedFromGDIButton = true;
            }

            DisableArrowKeys(e);
        }

        private void btnCancel_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            DisableArrowKeys(e);
        }

        private void btnOK_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            Key key = e.Key == Key.System ? e.SystemKey : e.Key;
            // Keyboard.IsKeyDown reads the live Shift state, so a plain Tab from OK leaves the
            // flag false.
            if (Keyboard.IsKeyDown(Key.LeftShift) || Keyboard.IsKeyDown(Key.RightShift))
            {
                if (key == Key.Tab)
                {
                    isShiftTabPressedFromOKButton = true;
                }
            }
            DisableArrowKeys(e); 
        }

        /// <summary>
        /// To Handle Navigation using keyboard arrow keys
        /// </summary>
        private void DisableArrowKeys(KeyEventArgs e)
        {
            try
            {
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                // All four arrow keys are marked handled, so they cannot move focus between the
                // buttons.
                if (key == Key.Right || key == Key.Down || key == Key.Left || key == Key.Up)
                {
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
               Logger.Logger.Log(ex);
            }
           
        }

        /// <summary>
        /// Window keydown eventhandler
        /// </summary>
        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter (Key.Return) anywhere in the window passes the tree to OnOKButtonClick.
            if ((e.Key == Key.System ? e.SystemKey : e.Key) == Key.Return)
            {
                resourceDataSelectionViewModel.OnOKButtonClick(trvMenu);
            }
        }

        #endregion 
    }
}
