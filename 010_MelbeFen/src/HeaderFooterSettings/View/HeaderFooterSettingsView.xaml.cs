/*
 * Restricts what can be typed or pasted into the six header and footer text boxes of a settings
 * window. The constructor binds the window to the view model and routes every paste into those
 * boxes through OnPaste. OnPaste builds the text as it would look after the paste and cancels the
 * paste, with a deferred information message, when the result breaks the size, line or character
 * checks. TextBoxPreviewKeyDown screens each key before the text box handles it, cancelling
 * restricted keys and keys that would push a line past HeaderFooterMaxAllowedBytesPerLine. Both
 * handlers record text in LeftHeaderPreviousText whenever they let input through.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MelbeFen.HeaderFooterSettings.ViewModel;
using MelbeFen.Helper;
using MelbeFen.Properties;
using MelbeFen.Service;
using Utilities;

namespace MelbeFen.HeaderFooterSettings.View
{
    public partial class HeaderFooterSettingsView : Window
    {
        private HeaderFooterSettingsViewModel _headerFooterSettingsViewModel;
        /// <summary>
        /// Holds the last text accepted by either handler for whichever box raised the event, not
        /// only the left header; it starts empty.
        /// </summary>
        public string LeftHeaderPreviousText { get; set; }

        /// <summary>
        /// Byte limit for a single line, compared against ByteSize when a key would join two lines
        /// or lengthen the current one.
        /// </summary>
        private static readonly int HeaderFooterMaxAllowedBytesPerLine = 40;

        public HeaderFooterSettingsView(HeaderFooterSettingsViewModel headerFooterSettingsViewModel)
        {
            InitializeComponent();
            LeftHeaderPreviousText = string.Empty;
            DataContext = headerFooterSettingsViewModel;
            _headerFooterSettingsViewModel = headerFooterSettingsViewModel;
            // All six boxes share the same handler, so OnPaste works on e.Source rather than on a
            // fixed box.
            DataObject.AddPastingHandler(tbLeftHeader, OnPaste);
            DataObject.AddPastingHandler(tbCenterHeader, OnPaste);
            DataObject.AddPastingHandler(tbRightHeader, OnPaste);
            DataObject.AddPastingHandler(tbLeftFooter, OnPaste);
            DataObject.AddPastingHandler(tbCenterFooter, OnPaste);
            DataObject.AddPastingHandler(tbRightFooter, OnPaste);
        }

        /// <summary>
        /// Rebuilds the full text the box would hold after the paste, so the limits are checked on
        /// the result and not just on the pasted fragment.
        /// </summary>
        private void OnPaste(object sender, DataObjectPastingEventArgs e)
        {
            // Pastes that offer no Unicode text, even after allowed conversions, are left to the
            // default behaviour and are not checked.
            if (!e.SourceDataObject.GetDataPresent(DataFormats.UnicodeText, true))
                return;
            
            var txtBox = (TextBox)e.Source;
            var data = e.SourceDataObject.GetData(DataFormats.UnicodeText) as string;
            var originalText = txtBox.Text;
            var updatedText = originalText;

            var newTextBuilder = new System.Text.StringBuilder();

            if (!string.IsNullOrEmpty(originalText))
            {
                // With no selection, the paste is inserted at the caret; the start and end cases
                // produce the same result as a general insert. For example, "ABCD" with the caret
                // at 2 and "xy" pasted gives "ABxyCD".
                var caretIndex = txtBox.SelectionStart;
                var selectedText = txtBox.SelectedText;

                // A selection is replaced. For example, "ABCDE" with "BC" selected from index 1
                // and "xy" pasted gives "A" + "xy" + "DE" = "AxyDE".
                if (!string.IsNullOrEmpty(selectedText))
                {
                    // Copy whole content before selected text
                    newTextBuilder.Append(originalText.Substring(0, caretIndex));
                    // Paste new content
                    newTextBuilder.Append(data);
                    // Copy whole content after selected text
                    newTextBuilder.Append(originalText.Substring(caretIndex + selectedText.Length));
                }
                else if (caretIndex == 0)
                {
                    // Paste new content
                    newTextBuilder.Append(data);
                    // Copy whole content after selected paste content
                    newTextBuilder.Append(originalText);
                }
                else if (caretIndex == originalText.Length)
                {
                    // Copy whole content before selected paste content
                    newTextBuilder.Append(originalText);
                    // Paste new content after selected content
                    newTextBuilder.Append(data);
                }
                else
                {
                    // Copy whole content before caret position
                    newTextBuilder.Append(originalText.Substring(0, caretIndex));
                    // Paste new content
                    newTextBuilder.Append(data);
                    // Copy whole content after caret position
                    newTextBuilder.Append(originalText.Substring(caretIndex));
                }
            }
            else
            {
                // Paste new content
                newTextBuilder.Append(data);
            }
            updatedText = newTextBuilder.ToString();

            var valid = true;
            // Verify 200Bytes limit after copy and paste
            ICustomDialogService _dialogService = new DialogService();
            
            // The checks run in order: total size, then line count, then each line's size. The
            // first failure skips the rest, and all three failures share the same message.
            if (!updatedText.IsLessThanOrEqualTo200Bytes())
            {
                valid = false;
            }
            // Verify 5lines per field limit after copy and paste
            else if (!updatedText.IsLessThanOrEqualTo5Lines())
            {
                valid = false;
            }
            // Verify 40bytes per lines limit after copy and paste
            else
            {
                var rows = updatedText.Split(new[] { "\n" }, StringSplitOptions.None);
                foreach (var row in rows)
                {
                    if (!row.IsLessThanOrEqualTo40Bytes())
                    {
                        valid = false;
                        break;
                    }
                }
            }
            if (!valid)
            {
                // The message box is queued on the dispatcher so it opens after this handler
                // returns. CancelCommand stops the paste, which leaves the box's text unchanged.
                Dispatcher.BeginInvoke((Action) (() =>
                {
                    _dialogService.ShowMessageBox(MelbeFen.Properties.Resources.CopiedMoreThan200CharsInfoMsg, MessageTypes.Information);
                }));
                e.CancelCommand();
            }
            // Verify use only supported characters
            else if (!updatedText.IsValidText())
            {
                // Characters are checked only once every size limit passes, so an oversized paste
                // shows the size message even if it also holds unsupported characters.
                Dispatcher.BeginInvoke((Action)(() =>
                {
                    _dialogService.ShowMessageBox(MelbeFen.Properties.Resources.CopiedNotSupportedCharsInfoMsg, MessageTypes.Information);
                }));
                e.CancelCommand();
            }
            else
                LeftHeaderPreviousText = updatedText;
        }


        /// <summary>
        /// Presses of these keys are cancelled outright, except Oem1, which the isSpaceFound flag
        /// exempts.
        /// </summary>
        private static List<Key> RestrictedKeys = new List<Key>
        {
            Key.Oem1,Key.Oem2,Key.Oem3,Key.Oem4,Key.Oem5,Key.Oem6,Key.Oem7,Key.Oem8,Key.OemPlus, Key.OemMinus,Key.Insert, Key.Divide, Key.Multiply, Key.Subtract, Key.Add
        };

        // Note: added tab key as not even used as input key. used only to move between controls.
        private static List<Key> CursorNControlKeys = new List<Key>
        {
            Key.LeftCtrl, Key.RightCtrl, Key.LeftShift,Key.RightShift, Key.LeftAlt, Key.RightAlt, Key.Left, Key.Right, Key.Up, Key.Down, Key.Prior, Key.Next, Key.End, Key.Home, Key.Next, Key.Prior, Key.Tab
        };

        /// <summary>
        /// Digits, comma and period are cancelled only while Shift is held; without Shift they fall
        /// through to the byte-length check at the end.
        /// </summary>
        private static List<Key> SpecialCharKeys = new List<Key>
        {
             Key.OemComma, Key.OemPeriod, Key.D0, Key.D1,Key.D2,Key.D3,Key.D4,Key.D5,Key.D6,Key.D7,Key.D8,Key.D9
        };

        /// <summary>
        /// With Ctrl held, these keys are let through so copy, cut, paste and select-all keep
        /// working; a paste made this way still goes through OnPaste.
        /// </summary>
        private static List<Key> ControlCharKeys = new List<Key>
        {
            Key.C, Key.X, Key.V, Key.A
        };

        /// <summary>
        /// Runs before the text box acts on a key. The if/else chain applies the first rule that
        /// matches, so order matters: Ctrl shortcuts are allowed before Shift symbols and
        /// restricted keys are refused. For IME input, e.Key is ImeProcessed and the real key is in
        /// ImeProcessedKey, which is why each list is checked both ways.
        /// </summary>
        private void TextBoxPreviewKeyDown(object sender, KeyEventArgs e)
        {
            var isCancelKey = false;
            var isSpaceFound = false;
            var txtBox = ((TextBox)(e.Source));

            // Oem1 sets isSpaceFound whether or not Shift is held, which keeps it out of the
            // RestrictedKeys rejection below.
            if (Keyboard.Modifiers.HasFlag(System.Windows.Input.ModifierKeys.Shift))
            {
                if (e.Key == Key.Oem1 ||
                    (e.Key == Key.ImeProcessed && e.ImeProcessedKey == Key.Oem1))
                {
                    isSpaceFound = true;
                }
            }
            if (e.Key == Key.Oem1 ||
                (e.Key == Key.ImeProcessed && e.ImeProcessedKey == Key.Oem1))
            {
                isSpaceFound = true;
            }

            if ((Keyboard.Modifiers & ModifierKeys.Control) == ModifierKeys.Control &&
                (ControlCharKeys.Contains(e.Key) ||
                    (e.Key == Key.ImeProcessed && ControlCharKeys.Contains(e.ImeProcessedKey))))
            {
                isCancelKey = false;
            }
            else if ((Keyboard.Modifiers & ModifierKeys.Shift) == ModifierKeys.Shift &&
                (SpecialCharKeys.Contains(e.Key) ||
                    (e.Key == Key.ImeProcessed && SpecialCharKeys.Contains(e.ImeProcessedKey))))
            {
                isCancelKey = true;
            }
            else if (!isSpaceFound &&
                (RestrictedKeys.Contains(e.Key) || 
                    (e.Key == Key.ImeProcessed && RestrictedKeys.Contains(e.ImeProcessedKey))))
            {
                isCancelKey = true;
            }
            else if (CursorNControlKeys.Contains(e.Key) || 
                        (e.Key == Key.ImeProcessed && CursorNControlKeys.Contains(e.ImeProcessedKey)))
            {
                isCancelKey = false;
            }
            else if (e.Key == Key.Delete)
            {
                // Delete with no selection just before a "\r\n" removes the break and joins the
                // caret line with the next one. The join is refused when both lines together
                // exceed 40 bytes; for example, lines of 25 and 20 bytes give 45, so the key is
                // cancelled.
                int caretIndex = txtBox.SelectionStart;
                string txt = txtBox.Text;
                string selectedText = txtBox.SelectedText;
                int lineNumber = txtBox.GetLineIndexFromCharacterIndex(caretIndex);
                int totalNumberOfLines = txtBox.LineCount;

                if (string.IsNullOrEmpty(selectedText))
                {
                    if ((caretIndex < (txt.Length - 1)) && (txt.Substring(caretIndex, 2) == "\r\n") && lineNumber < totalNumberOfLines - 1)
                    {
                        if ((txtBox.GetLineText(lineNumber) + txtBox.GetLineText(lineNumber + 1)).ByteSize() > HeaderFooterMaxAllowedBytesPerLine)
                        {
                            isCancelKey = true;
                        }
                    }
                }
                else if (selectedText.Contains("\r\n"))
                {
                    // Deleting a selection that spans a break merges the caret line with the next
                    // one, minus the selected bytes; a total over 40 cancels the delete.
                    if ((txtBox.GetLineText(lineNumber) + txtBox.GetLineText(lineNumber + 1)).ByteSize() -
                            selectedText.ByteSize() > HeaderFooterMaxAllowedBytesPerLine)
                    {
                        isCancelKey = true;
                    }
                }
            }
            else if (e.Key == Key.Back)
            {
                int caretIndex = txtBox.SelectionStart;
                string txt = txtBox.Text;
                string selectedText = txtBox.SelectedText;
                int lineNumber = txtBox.GetLineIndexFromCharacterIndex(caretIndex);

                if (string.IsNullOrEmpty(selectedText))
                {
                    // Backspace right after a "\n" joins the current line onto the previous one,
                    // and the result is checked against the same 40-byte limit.
                    if ((caretIndex > 0) && (txt.Substring(caretIndex - 1, 1) == "\n")
                        && (lineNumber > 0))
                    {
                        if ((txtBox.GetLineText(lineNumber - 1) + txtBox.GetLineText(lineNumber)).ByteSize() > HeaderFooterMaxAllowedBytesPerLine)
                        {
                            isCancelKey = true;
                        }
                    }
                }
                else if (selectedText.Contains("\r\n"))
                {
                    if ((txtBox.GetLineText(lineNumber) + txtBox.GetLineText(lineNumber + 1)).ByteSize() -
                            selectedText.ByteSize() > HeaderFooterMaxAllowedBytesPerLine)
                    {
                        isCancelKey = true;
                    }
                }
            }
            else if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                // Enter is refused once the box's LineCount passes the five-line check, so no new
                // line can be started.
                int currentLine = txtBox.LineCount;

                // Verify 5lines per field limit
                if (currentLine.IsGreaterThanOrEqualTo5Lines())
                {
                    isCancelKey = true;
                }
            }
            else
            {
                // Any other key is treated as one that adds a character to the caret line.
                int caretIndex = txtBox.SelectionStart;
                int lineNumber = txtBox.GetLineIndexFromCharacterIndex(caretIndex);
                String curText = txtBox.GetLineText(lineNumber);
                string selectedText = txtBox.SelectedText;
                bool isIMEKey = e.Key == Key.ImeProcessed;

                if (string.IsNullOrEmpty(selectedText))
                {
                    // Without a selection, the current line may grow only while it is at most 39
                    // bytes, or at most 38 bytes for IME keys. For example, a 39-byte line still
                    // accepts a normal key but refuses an IME key.
                    if (isIMEKey)
                    {
                        if (curText.ByteSize() > 38)
                        {
                            isCancelKey = true;
                        }
                    }
                    else if (curText.ByteSize() > 39)
                    {
                        isCancelKey = true;
                    }
                }
                else if (selectedText.Contains("\r\n"))
                {
                    // Typing over a selection that spans a break is refused at 40 bytes or more.
                    // This is one byte stricter than the Delete and Backspace checks, because a
                    // character is added.
                    if (((txtBox.GetLineText(lineNumber) + txtBox.GetLineText(lineNumber + 1)).ByteSize() -
                            selectedText.ByteSize()) >= HeaderFooterMaxAllowedBytesPerLine)
                    {
                        isCancelKey = true;
                    }
                }
            }
            if (isCancelKey)
            {
                // Setting Handled stops the key from reaching the text box. Otherwise the text as
                // it stood before this key is recorded, since PreviewKeyDown runs before the edit.
                e.Handled = true;
            }
            else
                LeftHeaderPreviousText = txtBox.Text;
        }

        private void tbLeftHeader_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
        }

    }
}
