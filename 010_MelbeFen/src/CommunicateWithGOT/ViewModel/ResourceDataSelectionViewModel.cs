/*
 * Backs a dialog that reads the file list of one drive on a connected GOT and lets the user tick
 * files to pass on. The drive-info click checks that the command prompt and data-transfer tool are
 * present, sends a communication-setting command, then a get-drive-info command, and parses the
 * returned text into a MenuItem tree under Root that the tree view shows. Checkbox and Space-key
 * handlers keep ancestors and descendants consistent, using two static flags to tell programmatic
 * changes from user ones. OK turns the checked files into a quoted list and a space-separated list
 * stored in static fields, saves the drive index and closes; Cancel only closes.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Media;
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Command;
using Logger;
using Model.Configuration;
using Utiities;
using Utilities;
using MelbeFen.Properties;

namespace MelbeFen.CommunicateWithGOT.ViewModel
{
    public class ResourceDataSelectionViewModel : ViewModelBase
    {
        /// <summary>
        /// Loads the saved drive index before anything else; Root starts as an empty node that
        /// PrepareTree fills, and both output strings start empty rather than null, so
        /// PrepareString takes its append branch.
        /// </summary>
        public ResourceDataSelectionViewModel(ICustomDialogService dialogService)
        {
            this.dialogService = dialogService;
            GetAndSetSettingsFromXML();
            GetDriveInfoCommand = new RelayCommand<TreeView>(OnGetDriveInfoButtonClick);
            OKCommand = new RelayCommand<TreeView>(OnOKButtonClick);
            CancelCommand = new RelayCommand<object>(OnCancelButtonClick);
            CheckBoxClickCommand = new RelayCommand<RoutedEventArgs>(OnCheckBoxClick);
            CheckBoxCheckedCommand = new RelayCommand<RoutedEventArgs>(OnCheckBoxChecked);
            CheckBoxUncheckedCommand = new RelayCommand<RoutedEventArgs>(OnCheckBoxUnchecked);
            TreeViewPreviewKeyDown = new RelayCommand<KeyEventArgs>(OnTreeViewPreviewKeyDown);
            Root = new MenuItem();
            ResourceFileString = string.Empty;
            ResourceFileStringForDuplicacyCheck = string.Empty;
        }

        public int SourceDriveIndex
        {
            get => sourceDriveIndex;
            set
            {
                sourceDriveIndex = value;
                RaisePropertyChanged(nameof(SourceDriveIndex));
            }
        }

        public MenuItem Root
        {
            get => root;
            set
            {
                root = value;
                RaisePropertyChanged(nameof(Root));
            }
        }

        public string ResourceFileString { get; set; }

        public string ResourceFileStringForDuplicacyCheck { get; set; }

        public ICommand GetDriveInfoCommand { get; set; }

        public ICommand OKCommand { get; set; }

        public ICommand CancelCommand { get; set; }

        public ICommand CheckBoxClickCommand { get; set; }

        public ICommand CheckBoxCheckedCommand { get; set; }

        public ICommand CheckBoxUncheckedCommand { get; set; }

        public ICommand TreeViewPreviewKeyDown { get; set; }

        /// <summary>
        /// Static flags shared by the checkbox handlers and by every instance: while set,
        /// OnCheckBoxChecked skips checking children and OnCheckBoxUnchecked runs its sibling test
        /// instead of clearing children, so a parent changed by CheckIfChecked does not drag all
        /// its children along.
        /// </summary>
        public static bool parentCheckInProgress = false, parentUncheckInProgress = false;
        /// <summary>
        /// Set only after a drive tree has been built and added to the tree view.
        /// </summary>
        public static bool isTreeViewRefreshed = false;
        /// <summary>
        /// Results of OnOKButtonClick are kept static so they stay readable after the dialog closes
        /// and without a reference to this instance; pressing OK on an empty tree leaves their
        /// previous values.
        /// </summary>
        public static string ResourceFileStringToCWGVM = string.Empty;
        public static string ResourceFileStringToCWGVMForDuplicacyCheck = string.Empty;
        private ICustomDialogService dialogService;
        private MenuItem root;
        private int sourceDriveIndex;

        public Tuple<string, ResponseTypes> CommunicationSettingCommand()
        {
            try
            {
                string cmdString = string.Empty;
                // A serial interface builds the command from timeout and retry count only; other
                // interfaces also need the GOT IP address and peripheral port. With a non-serial
                // interface and a null address, cmdString stays empty and is still executed.
                if (ToolSettingsData.Instance.CommunicateWithGOT.PCSideInterface == (int)InterfaceOptions.SerialCommunication)
                {
                    cmdString = CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(ToolSettingsData.Instance.CommunicateWithGOT.Timeout, ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes);
                }
                else if (ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress != null)
                {
                    cmdString = CommonUtilityFunctionsForCWG.BuildCommunicationSettingCommand(ToolSettingsData.Instance.CommunicateWithGOT.GOTIPAddress, ToolSettingsData.Instance.CommunicateWithGOT.PeripheralSWCommunicationPortNo, ToolSettingsData.Instance.CommunicateWithGOT.Timeout, ToolSettingsData.Instance.CommunicateWithGOT.RetryTimes);
                }
               
                // Set mouse Mouse
                Mouse.OverrideCursor = Cursors.Wait;
                // The wait cursor covers the blocking call and is cleared on both the normal and
                // the exception path.
                Tuple<string, bool> executeCommand = CommonUtilityFunctionsForCWG.ExecuteCommunicationSettingCommand(cmdString);
             
                // Reset Mouse
                Mouse.OverrideCursor = null;
                // Success is decided by parsing the command output in Item1.
                return CommonUtilityFunctionsForCWG.CheckIfCommunicationSettingIsSuccessfulNew(executeCommand.Item1);
            }
            catch (Exception ex)
            {
                // Reset Mouse
                Mouse.OverrideCursor = null;
                Logger.Logger.Log(ex);
                // Exceptions are turned into InternalError with empty text after the cursor has
                // been reset.
                return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.InternalError);
            }
        }

        /// <summary>
        /// Executes the 'get drive info' command and gets the drive names of the drives present in the GOT.
        /// </summary>
        /// <returns>Returns type string.</returns>
        public Tuple<string, ResponseTypes> GetDriveCommand()
        {
            try
            {
                // The index is mapped to a letter, and anything other than A to G is rejected
                // before a command is built.
                string sourceDriveLetter = CommonUtilityFunctionsForCWG.GetSourceDriveLetterFromSelectedIndex(SourceDriveIndex);
                if (sourceDriveLetter != "A" && sourceDriveLetter != "B" && sourceDriveLetter != "C" && sourceDriveLetter != "D" && sourceDriveLetter != "E" && sourceDriveLetter != "F" && sourceDriveLetter != "G")
                    return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.InternalError);
                else
                {
                    string cmdString = CommonUtilityFunctionsForCWG.BuildGetDriveInfoCommand(sourceDriveLetter);
                    // The root title becomes the letter plus CommonUtilityData.Colon, so the top
                    // tree node reads like a drive name.
                    Root.Title = sourceDriveLetter + CommonUtilityData.Colon;
                    // Set mouse Mouse
                    Mouse.OverrideCursor = Cursors.Wait;
                    Tuple<string, bool> executeCommand = CommonUtilityFunctionsForCWG.ExecuteGetDriveInfo(cmdString);

                    // Reset Mouse
                    Mouse.OverrideCursor = null;
                    // Item2 reports whether the command ran; only then is its output parsed, and a
                    // false flag maps to InternalError.
                    if (executeCommand.Item2)
                        return CommonUtilityFunctionsForCWG.CheckIfGetDriveInfoIsSuccessful(executeCommand.Item1);
                    else
                        return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.InternalError);
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
                return new Tuple<string, ResponseTypes>(string.Empty, ResponseTypes.InternalError);
            }
        }

        /// <summary>
        /// Executes the operations for the Drive Information button click event.
        /// </summary>
        /// <param name="trvMenu">Tree view handle.</param>
        private void OnGetDriveInfoButtonClick(TreeView trvMenu)
        {
            try
            {
                // Clears the visible tree, unchecks Root and empties its children first, so each
                // click rebuilds from scratch and PrepareTree never merges into a previous drive's
                // nodes or brackets old folder titles twice.
                trvMenu.Items.Clear();
                Root.IsReallyChecked = false;
                Root.Items.Clear();
               
                // Two prerequisite checks run before any command is sent; each failing one shows
                // its own message and stops.
                if (CommonUtilityFunctionsForCWG.CheckCommandPromptPresence())
                {
                    if (CommonUtilityFunctionsForCWG.CheckDataTransfersPresence())
                    {
                        Tuple<string, ResponseTypes> comSettingFetchResult = CommunicationSettingCommand();

                        // Drive info is requested only after the communication setting reports
                        // Success; a GOT error response shows the text the GOT returned in Item1.
                        if (comSettingFetchResult.Item2 == ResponseTypes.Success)
                        {
                            Tuple<string, ResponseTypes> getDriveCommandResult = GetDriveCommand();

                            if (getDriveCommandResult.Item2 == ResponseTypes.Success)
                            {
                                // PrepareTree returns Root, so the tree view gets one top item
                                // whose children are the drive's folders and files.
                                trvMenu.Items.Add(PrepareTree(getDriveCommandResult.Item1));
                                isTreeViewRefreshed = true;
                                // Finds the tree view's ScrollViewer in its visual tree so the
                                // freshly loaded list starts at the top.
                                GetScrollViewer(trvMenu).ScrollToHome();
                            }
                            else if (getDriveCommandResult.Item2 == ResponseTypes.GOTErrorResponse)
                                dialogService.ShowMessageBox(getDriveCommandResult.Item1, MessageTypes.OK);
                            else
                                dialogService.ShowMessageBox(Properties.Resources.CWGOperationNotSuccessfulErrMsg, MessageTypes.OK);
                        }
                        else if (comSettingFetchResult.Item2 == ResponseTypes.GOTErrorResponse)
                            dialogService.ShowMessageBox(comSettingFetchResult.Item1, MessageTypes.OK);
                    }
                    else
                        dialogService.ShowMessageBox(Properties.Resources.CWGDataTransferToolAbsenceErrMsg, MessageTypes.OK);
                }
                else
                    dialogService.ShowMessageBox(Properties.Resources.CWGCMDAbsenceErrMsg, MessageTypes.OK);
            }
            catch (Exception ex)
            {
                // Reset Mouse
                Mouse.OverrideCursor = null;
                Logger.Logger.Log(ex);
            }
        }

        /// <summary>
        /// Executes the operations for the Ok button click event.
        /// </summary>
        /// <param name="obj">TreeView handle.</param>
        public void OnOKButtonClick(TreeView obj)
        {
            try
            {
                // Reads a selection only when a tree was built, in which case item zero is Root.
                if (obj.Items.Count > CommonUtilityData.ZeroConstant)
                {
                    // PrepareString walks from Root and returns both lists; Item1 goes to
                    // ResourceFileStringToCWGVM and Item2 to the duplicacy-check field.
                    Tuple<string, string> returnValue = PrepareString((MenuItem)obj.Items[CommonUtilityData.ZeroConstant]);
                    ResourceFileStringToCWGVM = returnValue.Item1;
                    ResourceFileStringToCWGVMForDuplicacyCheck = returnValue.Item2;
                }
                // The drive index is saved to settings even when no tree was loaded, then the
                // dialog closes.
                ToolSettingsData.Instance.CommunicateWithGOT.SourceDriveIndex = SourceDriveIndex;
                dialogService.CloseDialog();
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }

        private void OnCancelButtonClick(object obj)
        {
            dialogService.CloseDialog();
        }

        #region CheckBox_Ckeck_Selections
        /// <summary>
        /// The clicked CheckBox's DataContext is its MenuItem; CheckIfChecked takes that item's
        /// IsReallyChecked as its current state and spreads it up or down the tree.
        /// </summary>
        private void OnCheckBoxClick(RoutedEventArgs e)
        {
            CheckIfChecked((MenuItem)((CheckBox)e.OriginalSource).DataContext);
        }

        /// <summary>
        /// Checking for parentchild relationship for CheckBox selection.
        /// </summary>
        /// <param name="temp">Selected Node</param>
        internal static void CheckIfChecked(MenuItem temp)
        {
            // Unchecked case: clear every descendant, then uncheck the parent only if none of its
            // children is still checked.
            if (!temp.IsReallyChecked)
            {
                // The recursion only enters children that have children of their own, so a whole
                // subtree is cleared depth first.
                foreach (MenuItem item in temp.Items)
                {
                    item.IsReallyChecked = false;
                    if (item.Items.Count > CommonUtilityData.ZeroConstant)
                        CheckIfChecked(item);
                }
                if (temp.Parent != null)
                {
                    if (!temp.Parent.Items.Any(p => p.IsReallyChecked == true)) // Checking if any siblings are left checked
                    {
                        // The flag tells OnCheckBoxUnchecked that this uncheck comes from here, so
                        // its sibling test can carry the uncheck one more level upward.
                        parentUncheckInProgress = true;
                        temp.Parent.IsReallyChecked = false;
                    }
                }
            }
            else
            {
                // Checked case: the parent is checked and then handled the same way, so every
                // ancestor up to the top node becomes checked; the node's own children are not
                // touched here.
                if (temp.Parent != null)
                {
                    // While the flag is set, OnCheckBoxChecked skips its check-all-children step,
                    // so checking C:\A\x.png checks A and the root but leaves C:\A\y.png
                    // unchecked.
                    parentCheckInProgress = true;
                    temp.Parent.IsReallyChecked = true;
                    CheckIfChecked(temp.Parent);
                    // Every ancestor is assigned while the flag is true; it is cleared only after
                    // the recursion returns.
                    parentCheckInProgress = false;
                }
            }
        }

        private void OnCheckBoxChecked(RoutedEventArgs e)
        {
            // Only a user-driven check cascades, and only to the item's direct children.
            if (!parentCheckInProgress)
            {
                foreach (MenuItem item in ((MenuItem)((CheckBox)e.OriginalSource).DataContext).Items)
                        item.IsReallyChecked = true;
                parentCheckInProgress = false;
            }
        }

        private void OnCheckBoxUnchecked(RoutedEventArgs e)
        {
            // parentUncheckInProgress is set back to false only on this branch, so after a
            // programmatic uncheck it stays true until a user uncheck clears it.
            if (!parentUncheckInProgress)
            {
                foreach (MenuItem item in ((MenuItem)((CheckBox)e.OriginalSource).DataContext).Items)
                        item.IsReallyChecked = false;
                parentUncheckInProgress = false;
            }
            else
            {
                // For a programmatic uncheck, the parent is unchecked too once none of its
                // children remains checked, which lets the change climb one more level per event.
                MenuItem temp = (MenuItem)((CheckBox)e.OriginalSource).DataContext;
                if (temp.Parent != null)
                {
                    if (!temp.Parent.Items.Any(p => p.IsReallyChecked == true))  // Checking if any siblings are left checked
                            temp.Parent.IsReallyChecked = false;
                }
            }
        }

        /// <summary>
        /// Executes the operations for the tree view key down pressed event.
        /// </summary>
        /// <param name="e"></param>
        private void OnTreeViewPreviewKeyDown(KeyEventArgs e)
        {
            try
            {
                // With Alt held, WPF reports Key.System and puts the real key in SystemKey, so
                // this reads the actual key in both cases.
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                if (key == Key.Space)
                {
                    // Space toggles the MenuItem behind the focused TreeViewItem and runs the same
                    // propagation as a click; if OriginalSource is not a TreeViewItem, the cast
                    // throws and the exception is only logged.
                    MenuItem temp = (MenuItem)((TreeViewItem)e.OriginalSource).DataContext;
                    if (temp.IsReallyChecked)
                    {
                        temp.IsReallyChecked = false;
                        CheckIfChecked(temp);
                    }
                    else
                    {
                        temp.IsReallyChecked = true;
                        CheckIfChecked(temp);
                    }
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
        #endregion CheckBox_Ckeck_Selections

        /// <summary>
        /// Gets the settingsfrom xml on form load and sets it to UI controls
        /// </summary>
        private void GetAndSetSettingsFromXML()
        {
            // A stored index outside the A to G range falls back to zero.
            if (ValidateSourceDrive(ToolSettingsData.Instance.CommunicateWithGOT.SourceDriveIndex))
                SourceDriveIndex = ToolSettingsData.Instance.CommunicateWithGOT.SourceDriveIndex;
            else
                SourceDriveIndex = CommonUtilityData.ZeroConstant;
        }

        /// <summary>
        /// Validates the source drive index obtained from the configuration file.
        /// </summary>
        /// <param name="index">Source Drive Index</param>
        /// <returns>Returns true or false.</returns>
        private bool ValidateSourceDrive(int index)
        {
            // Both bounds are inclusive, so the indexes of A and of G are both accepted.
            if (index >= (int)SourceDriveAlphabet.A && index <= (int)SourceDriveAlphabet.G)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Provides file & folder structure from drive information
        /// </summary>
        /// <param name="data">Drive information</param>
        /// <returns></returns>
        public MenuItem PrepareTree(string data)
        {
            try
            {
                // Split with no arguments breaks on any whitespace, so each path must be a single
                // word; an empty word from adjacent separators yields one empty segment and adds
                // nothing.
                string[] result = data.Split();
                foreach (string word in result)
                {
                    // Words that IsResourceFile rejects are skipped entirely.
                    if (IsResourceFile(word))
                    {
                        // For example, C:\A\B\f.png splits into C:, A, B and f.png; segment zero
                        // is the drive, which Root stands for, so only segments from one onward
                        // are attached.
                        string[] nodes = word.Split('\\');

                        for (int i = 0; i < nodes.Length; i++)
                        {
                            MenuItem node = new MenuItem();
                            parentCheckInProgress = false;
                            if (i != 0)
                            {
                                // For segment i, FindParent descends i-1 levels from Root,
                                // following segments from nodeParameters.NodeIndex onward, and
                                // returns the deepest node it could match.
                                MenuItem parentNode = FindParent(Root, nodes, i - 1, (int)nodeParameters.NodeIndex);
                                // A segment is added only if the parent has no child with that
                                // exact title, so files in the same folder share one folder node;
                                // otherwise the freshly created node is discarded.
                                BuildNewNode(parentNode, node, nodes[i], word);
                            }
                        }
                    }
                }
                
                // Folder marking runs only after all words are placed, because it wraps titles in
                // brackets while FindParent matches on the plain titles.
                this.ClassifyFolderAndFile(Root);
                
                return Root;
            }
            catch (Exception e)
            {
                Logger.Logger.Log(e);
                return Root;
            }
        }

        /// <summary>
        /// Creates child node
        /// </summary>
        /// <param name="parentNode">Parent node</param>
        /// <param name="newNode">Child node</param>
        /// <param name="newTitle">Child node title</param>
        /// <param name="word">File name</param>
        public void BuildNewNode(MenuItem parentNode, MenuItem newNode, string newTitle, string word)
        {
            // Case-sensitive title match among the parent's direct children only.
            bool res = false;
            foreach (MenuItem parent in parentNode.Items)
            {
                if (parent.Title.Equals(newTitle))
                {
                    res = true;
                    break;
                }
            }

            if (!res)
            {
                newNode.Title = newTitle;
                newNode.Parent = parentNode;
                // Every node, folder or file, stores the whole path of the word that created it;
                // PrepareString reads FullPath only for non-folders, where it is the file's own
                // path.
                newNode.FullPath = word;
                parentNode.Items.Add(newNode);
            }
        }

        /// <summary>
        /// Finds the parent node
        /// </summary>
        /// <param name="temp">Parent node</param>
        /// <param name="nodes">File path array</param>
        /// <param name="sequenceNo">File counter</param>
        /// <param name="nodeIndex">Folder counter</param>
        /// <returns></returns>
        public MenuItem FindParent(MenuItem temp, string[] nodes, int sequenceNo, int nodeIndex)
        {
            try
            {
                // Each call consumes one level: it moves into the child whose title matches
                // nodes[nodeIndex] ignoring case, or stays put if none matches, then recurses with
                // one step fewer and the next segment.
                if (sequenceNo > 0)
                {
                    if (temp.Items.Any(p => p.Title.Equals(nodes[nodeIndex], StringComparison.CurrentCultureIgnoreCase)))
                        temp = temp.Items.Where(p => p.Title.Equals(nodes[nodeIndex], StringComparison.CurrentCultureIgnoreCase)).First();

                    sequenceNo--;
                    return FindParent(temp, nodes, sequenceNo, ++nodeIndex);
                }
                else
                {
                    return temp;
                }
            }
            catch (Exception e)
            {
                Logger.Logger.Log(e);
                // On an exception, such as nodeIndex running past the array, a new detached
                // MenuItem is returned, so the node built under it does not appear under Root.
                return new MenuItem();
            }
        }

        /// <summary>
        /// Classify tree view into file and folder
        /// </summary>
        public void ClassifyFolderAndFile(MenuItem root)
        {
            foreach (MenuItem node in root.Items)
            {
                // Any node with children counts as a folder; childless nodes keep IsFolder false
                // and are treated as files, and Root itself is left unchanged.
                if (node.Items.Count > 0)
                {
                    node.IsFolder = true;
                    // A folder titled A becomes OpenSquareBracketConstant, then A, then
                    // CloseSquareBracketConstant.
                    node.Title = CommonUtilityData.OpenSquareBracketConstant + node.Title + CommonUtilityData.CloseSquareBracketConstant;
                    ClassifyFolderAndFile(node);
                }
            }
        }

        /// <summary>
        /// Selected GOT data are stored in a string to pass it to transjector.
        /// </summary>
        /// <param name="obj">Parent node of the tree view.</param>
        public Tuple<string, string> PrepareString(MenuItem obj)
        {
            // Only checked nodes are visited, and the children of an unchecked node are skipped
            // whatever their own state.
            foreach (MenuItem childNode in obj.Items)
            {
                if (childNode.IsReallyChecked)
                {
                    // Folders contribute nothing themselves; only files are written into the
                    // strings.
                    if (!childNode.IsFolder)
                    {
                        if (ResourceFileString != null)
                        {
                            // Each file is appended in double quotes followed by a space, and
                            // separately after a OneSpace separator; checked files p1 and p2 give
                            // "p1" "p2" with a trailing space, and OneSpace p1 OneSpace p2.
                            ResourceFileString = ResourceFileString + "\"" + childNode.FullPath + "\" ";
                            ResourceFileStringForDuplicacyCheck = ResourceFileStringForDuplicacyCheck + CommonUtilityData.OneSpace + childNode.FullPath;
                        }
                        else
                        {
                            // Reached only after ResourceFileString has been set to null through
                            // its public setter; the first file then starts both strings with no
                            // leading separator.
                            ResourceFileString = "\"" + childNode.FullPath + "\" ";
                            ResourceFileStringForDuplicacyCheck = childNode.FullPath;
                        }
                    }

                    if (childNode.Items.Count > CommonUtilityData.ZeroConstant)
                        PrepareString(childNode);
                }
            }

            // The strings accumulate in instance properties across the recursive calls and across
            // repeated calls on this instance, so the pair returned covers every checked file
            // gathered so far.
            return new Tuple<string, string>(ResourceFileString, ResourceFileStringForDuplicacyCheck);
        }

        /// <summary>
        /// Identifies project data and resource data
        /// </summary>
        /// <param name="node">Selected node</param>
        /// <returns>Returns true or false</returns>
        private bool IsResourceFile(string node)
        {
            // Returns false only for a word containing FullStopConstant whose upper-case form
            // contains none of the four extension constants; words without that character, and
            // words with any of those extensions, are kept.
            if ((node.Contains(CommonUtilityData.FullStopConstant) &&
                !node.ToUpper().Contains(CommonUtilityData.G2RFileExtension) &&
                !node.ToUpper().Contains(CommonUtilityData.G2AFileExtension) &&
                !node.ToUpper().Contains(CommonUtilityData.G2OFileExtension) &&
                !node.ToUpper().Contains(CommonUtilityData.G2LFileExtension)))
                    return false;
            else
                    return true;
        }

        /// <summary>
        /// Depth-first search of the visual tree that returns the first ScrollViewer found, or null
        /// for a null element or when none exists.
        /// </summary>
        public static ScrollViewer GetScrollViewer(UIElement element)
        {
            if (element == null)
            {
                return null;
            }
            ScrollViewer viewer = null;
            // The loop stops as soon as a child, or anything beneath it, has yielded a viewer.
            for (int index = 0; (index < VisualTreeHelper.GetChildrenCount(element)) && (viewer == null); index++)
            {
                if (VisualTreeHelper.GetChild(element, index) is ScrollViewer)
                {
                    viewer = (ScrollViewer)VisualTreeHelper.GetChild(element, index);
                }
                else
                {
                    // A child that is not a UIElement becomes null here, which returns null at
                    // once, so the search moves on to the next sibling.
                    viewer = GetScrollViewer(VisualTreeHelper.GetChild(element, index) as UIElement);
                }
            }
            return viewer;
        }
    }
}
