/*
 * Puts message boxes and dialog windows behind one interface, so view models can raise prompts and
 * open views without touching WPF windows; some prompts return their answer directly, others as a
 * task.
 */
using System.Windows;
using System;
using Utilities;
using Microsoft.Win32;
using System.Threading.Tasks;

namespace MelbeFen
{
    /// <summary>
    /// Interface to create custom message box
    /// </summary>
    public interface ICustomDialogService
    {
        void ShowMessageBox(string message, MessageTypes messageType);
        void ShowMessageBoxModal(string message, MessageTypes messageType);
        Task<bool> ShowYesNoMsgBox(string message, MessageTypes messageType);
        Task<MessageBoxResult> ShowOKCancelMessageBox1(string message, MessageTypes messageType);
        Task<bool> ShowYesNoMessagBox(string message, MessageTypes messageType);
        /// <summary>
        /// Takes the view type and its arguments, as when the service settings view model opens its
        /// own settings view and passes itself.
        /// </summary>
        bool? ShowDialog(Type type, params object[] parameters);
        /// <summary>
        /// The service settings view model calls this before opening a replacement dialog.
        /// </summary>
        void CloseDialog();
        void ShowDialogExt(Type type, params object[] parameters);
        MessageBoxResult ShowYesNoCancelMessageBox(string message, MessageTypes messageType);
        MessageBoxResult ShowYesNoCancelMsgBox(string message, MessageTypes messageType);
        bool ShowYesNoMessag(string message, MessageTypes messageType);
        bool ShowYesNoMessage(string message, MessageTypes messageType);
        MessageBoxResult ShowOkCancelMessageBox(string message, MessageTypes messageType);
    }
}
