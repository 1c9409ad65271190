/*
 * Builds a whole message window in code. A wrapped message, the folder path as a clickable link
 * and an OK button are stacked vertically, and the window sizes itself to them.
 */
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using DialogResources = Mileria.IndustrialCloud.Properties.Resources;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// A message box whose second line is a link that opens the folder of the local file.
    /// </summary>
    public class MessageBoxWithHyperLink : Window
    {
        public MessageBoxWithHyperLink(string message, string directoryPath)
        {
            Title = DialogResources.Title;
            SizeToContent = SizeToContent.WidthAndHeight;
            ResizeMode = ResizeMode.NoResize;
            WindowStartupLocation = WindowStartupLocation.CenterScreen;

            var link = new Hyperlink(new Run(directoryPath));
            // UseShellExecute hands the path to the shell, so the folder opens as it would from
            // the desktop.
            link.Click += (sender, e) => Process.Start(new ProcessStartInfo(directoryPath) { UseShellExecute = true });

            // IsDefault and IsCancel make both Enter and Escape press OK, which closes the window.
            var okButton = new Button { Content = DialogResources.OKButton, MinWidth = 80, IsDefault = true, IsCancel = true, HorizontalAlignment = HorizontalAlignment.Right };
            okButton.Click += (sender, e) => Close();

            var panel = new StackPanel { Margin = new Thickness(12) };
            // Because SizeToContent sizes the window to its content, MaxWidth with wrapping keeps
            // a long message from widening the window.
            panel.Children.Add(new TextBlock { Text = message, TextWrapping = TextWrapping.Wrap, MaxWidth = 480 });
            panel.Children.Add(new TextBlock(link) { Margin = new Thickness(0, 8, 0, 12) });
            panel.Children.Add(okButton);
            Content = panel;
        }
    }
}
