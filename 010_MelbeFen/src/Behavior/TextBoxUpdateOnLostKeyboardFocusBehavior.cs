using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interactivity;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// This Behavior is added on TextBox.
    /// This class is used to set the Focus on other element
    /// if Textbox is not in focus
    /// </summary>
    public class TextBoxUpdateOnLostKeyboardFocusBehavior : Behavior<TextBox>
    {
        /// <summary>
        /// overrides
        /// </summary>
        protected override void OnAttached()
        {
            if (this.AssociatedObject != null)
            {
                base.OnAttached();
                AssociatedObject.PreviewLostKeyboardFocus += OnPreviewKeyboardLostFocus;
            }
        }

        /// <summary>
        /// overrides
        /// </summary>
        protected override void OnDetaching()
        {
            if (this.AssociatedObject != null)
            {
                AssociatedObject.PreviewLostKeyboardFocus -= OnPreviewKeyboardLostFocus;
                base.OnDetaching();
            }
        }

        /// <summary>
        /// Handler method
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">KeyboardEventArgs</param>
        private void OnPreviewKeyboardLostFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            TextBox textbox = sender as TextBox;
            // Same logic as OutputOnLostKeyboardFocusBehavior: only a move to no new focus target
            // sends focus to an ancestor.
            if (textbox != null && e.NewFocus == null)
            {
                // The logical Parent chain is walked; a non-FrameworkElement ancestor makes the
                // cast throw.
                FrameworkElement nextElement = (FrameworkElement)textbox.Parent;

                // Search focusable parent element
                while (nextElement != null && !nextElement.Focusable)
                {
                    nextElement = (FrameworkElement)nextElement.Parent;
                }

                // A null nextElement, when no ancestor is focusable, clears the focused element of
                // the scope.
                FocusManager.SetFocusedElement(FocusManager.GetFocusScope(textbox), nextElement);
            }
            else
            {
                // Any move to a real new target is undone by refocusing the old element.
                e.OldFocus.Focus();
            }
        }
    }
}
