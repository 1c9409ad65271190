/*
 * Opens modal progress-bar and wait-cursor windows and closes them later, keeping each open window
 * in a static field. Each Show method creates a new window, stores it, sets its owner and data
 * context, and queues ShowDialog on the window's dispatcher with BeginInvoke. The caller therefore
 * returns before the modal loop starts. Each Close method closes whatever window its field
 * currently holds. Show must come before the matching Close, and only the most recently shown
 * window of each kind can be closed.
 */
using MelbeFen.ProgressBar.View;
using MelbeFen.ProgressBar.ViewModel;
using System;
using System.Windows;

namespace MelbeFen.Service
{
    /// <summary>
    /// Custom service for progress bar and percentage indicator
    /// </summary>
    public static class CustomService
    {
        /// <summary>
        /// One slot per kind of window; a second Show of the same kind overwrites the reference to
        /// the earlier window.
        /// </summary>
        private static ProgressBarView progressBar;
        private static ProgressIndicator progressIndicator;
        private static CommunicateWithGOT.View.ProgressIndicatorCWG progressIndicatorCWG;

        /// <summary>
        /// Closes the progress bar.
        /// </summary>
        internal static void CloseProgressBar()
        {
            // Closes the window stored by the last ShowProgressBar call.
            progressBar.Close();
        }

        /// <summary>
        /// Shows the progress bar.
        /// </summary>
        /// <param name="mainWindow">The main window.</param>
        /// <param name="viewModel">The view model.</param>
        internal static void ShowProgressBar(Window mainWindow, ProgressBarViewModel viewModel)
        {
            progressBar = new ProgressBarView();
            // Setting the owner keeps the dialog above the main window and ties its lifetime to
            // that window.
            progressBar.Owner = mainWindow;
            progressBar.DataContext = viewModel;

            // The outer Action runs immediately; the real work is the BeginInvoke, which queues
            // ShowDialog so the event handler that called this is not blocked inside the modal
            // loop.
            new Action(() =>
            {
                progressBar.Dispatcher.BeginInvoke(new Action(() =>
                {
                    progressBar.ShowDialog();
                }));
            }).Invoke();
        }

        /// <summary>
        /// Shows the progress indicator.
        /// </summary>
        /// <param name="mainWindow">The main window.</param>
        /// <param name="viewModel">The view model.</param>
        internal static void ShowWaitCursor(Window mainWindow, ProgressIndicatorViewModel viewModel)
        {
            progressIndicator = new ProgressIndicator();
            progressIndicator.Owner = mainWindow;
            progressIndicator.DataContext = viewModel;

            new Action(() =>
            {
                progressIndicator.Dispatcher.BeginInvoke(new Action(() =>
                {
                    progressIndicator.ShowDialog();
                }));
            }).Invoke();
        }

        /// <summary>
        /// Overload for the CWG indicator; it is tracked in its own field and is closed by
        /// CloseWaitCursorCWG, not by CloseWaitCursor.
        /// </summary>
        internal static void ShowWaitCursor(Window mainWindow, CommunicateWithGOT.ViewModel.ProgressIndicatorViewModelCWG viewModel)
        {
            progressIndicatorCWG = new CommunicateWithGOT.View.ProgressIndicatorCWG();
            progressIndicatorCWG.Owner = mainWindow;
            progressIndicatorCWG.DataContext = viewModel;

            new Action(() =>
            {
                progressIndicatorCWG.Dispatcher.BeginInvoke(new Action(() =>
                {
                    progressIndicatorCWG.ShowDialog();
                }));
            }).Invoke();
        }

        /// <summary>
        /// Shows the progress indicator.
        /// </summary>
        /// <param name="viewModel">The view model.</param>
        internal static void ShowWaitCursor(ProgressIndicatorViewModel viewModel)
        {
            // No owner is set here, so this indicator is not tied to any window, unlike the
            // overload that takes mainWindow.
            progressIndicator = new ProgressIndicator();
            progressIndicator.DataContext = viewModel;

            new Action(() =>
            {
                progressIndicator.Dispatcher.BeginInvoke(new Action(() =>
                {
                    progressIndicator.ShowDialog();
                }));
            }).Invoke();
        }

        /// <summary>
        /// Closes the page loader.
        /// </summary>
        internal static void CloseWaitCursor()
        { progressIndicator.Close(); }

        /// <summary>
        /// Closes the window stored by the CWG overload of ShowWaitCursor.
        /// </summary>
        internal static void CloseWaitCursorCWG()
        { progressIndicatorCWG.Close(); }

        internal static void WaitCursor()
        { }
    }
}
