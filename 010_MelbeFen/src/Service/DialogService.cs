/*
 * Implements ICustomDialogService on top of WPF windows and MessageBox. ShowDialog and
 * ShowDialogExt build a window by reflection from a Type and constructor arguments and show it
 * modally, remembering it so CloseDialog can close it. Every message box uses the ToolName
 * resource as its caption and maps a MessageTypes value to an icon through getMessageBoxImage.
 * Several methods marshal to the application dispatcher so worker threads can call them. The async
 * variants run that marshalled call on a thread-pool task so the caller can await the answer.
 */
using System;
using System.Threading.Tasks;
using System.Windows;

namespace MelbeFen.Service
{
    /// <summary>
    /// Class for handling custom messages
    /// </summary>
    public class DialogService: ICustomDialogService
    {
        /// <summary>
        /// Holds the last window opened by ShowDialog or ShowDialogExt; CloseDialog closes it and
        /// clears it.
        /// </summary>
        private Window dialogWindow;

        /// <summary>
        /// Shows the dialog.
        /// </summary>
        /// <param name="type">Type of window to open as a dialog</param>
        /// <param name="parameters">The params to be passed to the opened window</param>
        /// <returns>
        /// A Boolean? value that signifies whether the operation executed as required
        /// </returns>
        /// <exception cref="System.ArgumentNullException">type</exception>
        public bool? ShowDialog(Type type, params object[] parameters)
        {
            if (type == null)
            {
                throw new ArgumentNullException("type");
            }

            // CreateInstance picks the constructor matching the arguments, e.g.
            // ShowDialog(typeof(SomeWindow), "x") needs a constructor taking a string; if none
            // matches it throws MissingMethodException.
            object window = Activator.CreateInstance(type, parameters);
            // A type that is not a Window is created but never shown, and dialogWindow keeps its
            // previous value.
            if (!(window is Window))
            {
                return false;
            }
            dialogWindow = window as Window;

            dialogWindow.ShowActivated = true;
            dialogWindow.ShowInTaskbar = false;
            // The owner is whichever window comes first in the application's window collection.
            dialogWindow.Owner = Application.Current.Windows[0];
            // ShowDialog blocks until the window closes and returns its DialogResult.
            return dialogWindow.ShowDialog();
        }

        /// <summary>
        /// Closes the dialog.
        /// </summary>
        public void CloseDialog()
        {
            // The null check lets CloseDialog run when nothing is open; clearing afterwards makes
            // repeated calls do nothing.
            if (dialogWindow != null)
            {
                dialogWindow.Close();
            }
            dialogWindow = null;
        }

        /// <summary>
        /// Shows the message box.
        /// </summary>
        /// <param name="message">The message to be displayed.</param>
        /// <param name="messageType">Type of the message.</param>
        public void ShowMessageBox(string message, Utilities.MessageTypes messageType)
        {
            // Exceptions from the message box are logged and not passed to the caller.
            try
            {
                // There is no owner and no dispatcher marshalling, so this shows on the calling
                // thread.
                MessageBox.Show(message, Properties.Resources.ToolName, MessageBoxButton.OK, getMessageBoxImage(messageType));   
            }
            catch (Exception exc)
            {
              
                Logger.Logger.Log(exc);
            }
        }

        public void ShowMessageBoxModal(string message, Utilities.MessageTypes messageType)
        {
            try
            {
                // Dispatcher.Invoke runs the box synchronously on the UI thread with the main
                // window as owner, so it is modal to that window even when called from another
                // thread.
                Application.Current.Dispatcher.Invoke(new Func<MessageBoxResult>(() => 
                    System.Windows.MessageBox.Show(Application.Current.MainWindow, message, Properties.Resources.ToolName, MessageBoxButton.OK, getMessageBoxImage(messageType))
                ));
            }
            catch (Exception exc)
            {

                Logger.Logger.Log(exc);
            }
        }

        public async Task<MessageBoxResult> ShowOKCancelMessageBox1(string message, Utilities.MessageTypes messageType)
        {
            // The result is captured by the closures below and written on the UI thread inside
            // Invoke.
            MessageBoxResult result = MessageBoxResult.None;

            // Task.Run keeps the waiting off the caller's thread, while Invoke blocks the pool
            // thread until the user answers; OK is the default button.
            Task<MessageBoxResult> returnResult = Task.Run(() =>
            {
                Application.Current.Dispatcher.Invoke(() =>
                    result = MessageBox.Show(
                        message,
                        Properties.Resources.ToolName,
                        MessageBoxButton.OKCancel,
                        getMessageBoxImage(messageType),
                        MessageBoxResult.OK
                    )
                );
                return result;
            });

            // Awaiting rethrows any exception raised while showing the box.
            await returnResult;
            if(returnResult.IsCompleted)
                return result;

            return MessageBoxResult.None;
        }

        /// <summary>
        /// Gets the type of the message box image.
        /// </summary>
        /// <param name="messageType">Type of the message.</param>
        /// <returns>Message box image for the specified message type</returns>
        private MessageBoxImage getMessageBoxImage(Utilities.MessageTypes messageType)
        {
            // Info maps to Asterisk, Error to Hand and Warning to Exclamation; any other value
            // falls back to Asterisk.
            switch (messageType)
            {
                case Utilities.MessageTypes.Info:
                    return MessageBoxImage.Asterisk;
                case Utilities.MessageTypes.Error:
                    return MessageBoxImage.Hand;
                case Utilities.MessageTypes.Warning:
                    return MessageBoxImage.Exclamation;
                default:
                    return MessageBoxImage.Asterisk;
            }
        }

        public async Task<bool> ShowYesNoMessagBox(string message, Utilities.MessageTypes messageType)
        {
            MessageBoxResult result = MessageBoxResult.None;

            // The pool thread waits in Invoke for the answer; the result is true only when the
            // user picks Yes.
            return await Task<bool>.Factory.StartNew(() => {
                Application.Current.Dispatcher.Invoke(() => result = MessageBox.Show(
                        message,
                        Properties.Resources.ToolName,
                        MessageBoxButton.YesNo, getMessageBoxImage(messageType)
                    ));
                return (result == MessageBoxResult.Yes);
            });

        }

        public async Task<bool> ShowYesNoMsgBox(string message, Utilities.MessageTypes messageType)
        {
            MessageBoxResult result = MessageBoxResult.None;

            // Same as ShowYesNoMessagBox except that No is the default button, so pressing Enter
            // without choosing yields false.
            return await Task<bool>.Factory.StartNew(() => {
                Application.Current.Dispatcher.Invoke(() => result = MessageBox.Show(
                        message,
                        Properties.Resources.ToolName,
                        MessageBoxButton.YesNo, getMessageBoxImage(messageType),
                        MessageBoxResult.No
                    ));
                return (result == MessageBoxResult.Yes);
            });
        }

        public bool ShowYesNoMessag(string message, Utilities.MessageTypes messageType)
        {
            MessageBoxResult result = MessageBoxResult.None;
            // Synchronous form: called on the UI thread, Dispatcher.Invoke runs the box inline;
            // called from another thread, it blocks until the user answers.
            Application.Current.Dispatcher.Invoke(() => result = MessageBox.Show(
                        message,
                        Properties.Resources.ToolName,
                        MessageBoxButton.YesNo, getMessageBoxImage(messageType)
                    ));
            return (result == MessageBoxResult.Yes);
        }

        /// <summary>
        /// Like ShowDialog but sets no owner and returns nothing; a type that is not a Window is
        /// silently ignored.
        /// </summary>
        public void ShowDialogExt(Type type, params object[] parameters)
        {
            if (type == null)
            {
                throw new ArgumentNullException("type");
            }
            object window = Activator.CreateInstance(type, parameters);
            if (!(window is Window))
            {
                return;
            }
            dialogWindow = window as Window;

            dialogWindow.ShowActivated = true;
            dialogWindow.ShowInTaskbar = false;
            dialogWindow.ShowDialog();
        }

        /// <summary>
        /// used for Message Box
        /// </summary>
        /// <param name="message">Message to be shown</param>
        /// <param name="messageType"> Message type</param>
        /// <returns>Result of the Message box</returns>
        public MessageBoxResult ShowYesNoCancelMessageBox(string message, Utilities.MessageTypes messageType)
        {
            // Called without the dispatcher, and Application.Current.MainWindow can only be read
            // on the UI thread, so callers must already be there; Cancel is the default button.
            return System.Windows.MessageBox.Show(Application.Current.MainWindow,
                                                    message,
                                                    Properties.Resources.ToolName,
                                                    MessageBoxButton.YesNoCancel, 
                                                    getMessageBoxImage(messageType), 
                                                    MessageBoxResult.Cancel);
        }

        /// <summary>
        /// used for Message Box
        /// </summary>
        /// <param name="message">Message to be shown</param>
        /// <param name="messageType"> Message type</param>
        /// <returns>Result of the Message box</returns>
        public MessageBoxResult ShowYesNoCancelMsgBox(string message, Utilities.MessageTypes messageType)
        {
            // Same as ShowYesNoCancelMessageBox except that Yes is the default button.
            return System.Windows.MessageBox.Show(Application.Current.MainWindow,
                                                    message,
                                                    Properties.Resources.ToolName,
                                                    MessageBoxButton.YesNoCancel, 
                                                    getMessageBoxImage(messageType), 
                                                    MessageBoxResult.Yes);
        }

        /// <summary>
        /// ShowOkCancelMessageBox
        /// </summary>
        /// <param name="message">Message to be shown</param>
        /// <param name="messageType"> Message type</param>
        /// <returns>Result of the Message box</returns>
        public MessageBoxResult ShowOkCancelMessageBox(string message, Utilities.MessageTypes messageType)
        {
            // No owner and no default button are given, so OK is the initial default.
            return System.Windows.MessageBox.Show(
                                                message,
                                                Properties.Resources.ToolName,
                                                MessageBoxButton.OKCancel, 
                                                getMessageBoxImage(messageType));
        }

        public bool ShowYesNoMessage(string message, Utilities.MessageTypes messageType)

        {
            MessageBoxResult result = MessageBoxResult.None;
            // Same as ShowYesNoMessag except that No is the default button.
            Application.Current.Dispatcher.Invoke(() => result = MessageBox.Show(
                        message,
                        Properties.Resources.ToolName,
                        MessageBoxButton.YesNo, getMessageBoxImage(messageType),
                        MessageBoxResult.No
                    ));
            return (result == MessageBoxResult.Yes);
        }
    }
}
