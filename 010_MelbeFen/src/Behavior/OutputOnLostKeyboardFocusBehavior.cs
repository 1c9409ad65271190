using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Interactivity;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// Behavior to move the focus to a focusable parent element when Textbox is not in focus
    /// </summary>
    public class OutputOnLostKeyboardFocusBehavior : Behavior<TextBox>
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
            // A null NewFocus means focus is leaving with no new target inside the app; only then
            // is focus handed to an ancestor.
            if (textbox != null && e.NewFocus == null)
            {
                // Walks the logical Parent chain; the cast throws if an ancestor is not a
                // FrameworkElement, such as a FrameworkContentElement.
                FrameworkElement nextElement = (FrameworkElement)textbox.Parent;

                // Search focusable parent element
                while (nextElement != null && !nextElement.Focusable)
                {
                    nextElement = (FrameworkElement)nextElement.Parent;
                }

                // If no focusable ancestor exists, nextElement is null and the scope's focused
                // element is cleared.
                FocusManager.SetFocusedElement(FocusManager.GetFocusScope(textbox), nextElement);
            }
            else
            {
                // When focus moves to another element, it is pulled back to the element losing it,
                // so this text box keeps focus.
                e.OldFocus.Focus();
            }
        }
    }
}
