/*
 * Code-behind for the main window: it creates a MainWindowViewModel as the data context and, on
 * load, puts keyboard focus on the toolbar's select-all button, or on refresh when select-all is
 * disabled. It also hooks the hosting window's KeyDown so that F10 returns focus there. When
 * OnDataContextChanged runs, it subscribes to the view model's progress and wait-cursor events,
 * unless the start mode is "auto". Those events go to CustomService, which opens or closes modal
 * indicator windows owned by this window. It also registers an access-key handler that swallows
 * access keys pressed without Alt.
 */
using GalaSoft.MvvmLight;
using GalaSoft.MvvmLight.Messaging;
using MelbeFen.MainWindow.ViewModel;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;



namespace MelbeFen.MainWindow.View

{
    /// <summary>
    /// Interaction logic for MainWindowView.xaml
    /// </summary>
    public partial class MvvmView1 : Window
    {
        //this is initialize main window's view model with data. 
        private Boolean _altModifierPressed;
        /// <summary>
        /// The view model is built at field initialization, which runs before the constructor body,
        /// so it already exists when assigned to DataContext.
        /// </summary>
        MainWindowViewModel viewModel = new MainWindowViewModel();

        public MvvmView1()
        {
            InitializeComponent();
            this.DataContext = viewModel;
            this.Loaded += new RoutedEventHandler(
                (object sender, RoutedEventArgs e) =>
                {
                    // The KeyDown handler goes on the window hosting this view, so the F10 check
                    // sees key presses from any focused child.
                    Window parentWindow = Window.GetWindow(this);
                    // A disabled button cannot take focus, so refresh is the fallback target.
                    if (mainToolbar.btnSelectAll.IsEnabled == true)
                        mainToolbar.btnSelectAll.Focus();
                    else
                        mainToolbar.btnRefresh.Focus();
                    // Attaching here and detaching in Unloaded keeps exactly one subscription
                    // while the view is loaded.
                    parentWindow.KeyDown += ParentWindow_KeyDown;
                });

            this.Unloaded += new RoutedEventHandler(
                (object s, RoutedEventArgs e) =>
                {
                    Window parentWindow = Window.GetWindow(this);
                    parentWindow.KeyDown -= ParentWindow_KeyDown;
                });

        }

        private void ParentWindow_KeyDown(object sender, KeyEventArgs e)
        {
            // WPF reports F10 as Key.System with the real key in SystemKey, so the check reads
            // SystemKey rather than Key.
            if (e.SystemKey == Key.F10)
            {
                Keyboard.ClearFocus();
                if (mainToolbar.btnSelectAll.IsEnabled == true)
                    mainToolbar.btnSelectAll.Focus();
                else
                    mainToolbar.btnRefresh.Focus();
                // Marking the event handled stops the default F10 processing after focus has been
                // moved to the toolbar.
                e.Handled = true;
            }
        }

        /// <summary>
        /// Raises the <see cref="E:DataContextChanged" /> event.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="DependencyPropertyChangedEventArgs"/> instance containing the event data.</param>
        private void OnDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // The new data context must be a MainWindowViewModel, because the cast and the event
            // subscriptions below depend on it.
            MainWindowViewModel mainVM = (MainWindowViewModel)e.NewValue;

            // The comparison is case-insensitive, so "Auto" or "AUTO" also skips the
            // subscriptions, and then no progress or wait windows are opened.
            if (App.IsStartFromStartUp.ToLower() != "auto")
            {
            mainVM.ProgressStartEventHandler += OnProgressStart;
            mainVM.WaitCursorStartEventHandler += OnWaitCursor;
            mainVM.ProgressEndEventHandler += OnProgressEnd;
            mainVM.WaitCursorEndEventHandler += OnWaitCursorEnd;
        }

            // A class handler applies to every UIElement in the application, not only to elements
            // inside this window.
            EventManager.RegisterClassHandler(typeof(UIElement), AccessKeyManager.AccessKeyPressedEvent, new AccessKeyPressedEventHandler(OnAccessKeyPressed));
        }

        private void OnWaitCursorEnd(object sender, EventArgs e)
        {
            Service.CustomService.CloseWaitCursor();
        }

        private void OnProgressEnd(object sender, EventArgs e)
        {
            Service.CustomService.CloseProgressBar();
        }

        private void OnProgressStart(object sender, EventArgs e)
        {
            // The progress view model is read from the current DataContext when the event fires,
            // not from the value captured in OnDataContextChanged.
            ProgressBar.ViewModel.ProgressBarViewModel vModel = ((MainWindowViewModel)DataContext).ProgressBarViewModel;
            Service.CustomService.ShowProgressBar(this, vModel);
        }

        private void OnWaitCursor(object sender, EventArgs e)
        {
            ProgressBar.ViewModel.ProgressIndicatorViewModel vModel = ((MainWindowViewModel)DataContext).ProgressIndicatorViewModel;
            Service.CustomService.ShowWaitCursor(this, vModel);
        }

        private void OnAccessKeyPressed(object sender, AccessKeyPressedEventArgs e)
        {
            // Only access keys that no element has claimed yet, with no scope or target resolved,
            // are considered.
            if (!e.Handled && e.Scope == null && e.Target == null)
            {
                // When Alt is not held, the press is marked handled with no target, so a plain
                // letter key never triggers an access-key element.
                if ((Keyboard.Modifiers & ModifierKeys.Alt) != ModifierKeys.Alt)
                {
                    e.Target = null;
                    e.Handled = true;
                }
            }
        }
    }
}
