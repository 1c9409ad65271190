/*
 * Connects the window to its view model and adjusts keyboard and clipboard behaviour. The
 * constructor sets the view model as DataContext and subscribes to its wait-cursor start and end
 * events. Those events open a progress indicator, taken from the same view model, and close it
 * through CustomService. The handlers also block pasting into the password box, push destination
 * text to its binding on each change, and stop arrow keys from moving focus off the buttons.
 */
using MelbeFen.CommunicateWithGOT.ViewModel;
using MelbeFen.Service;
using Logger;
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Markup;


namespace MelbeFen.CommunicateWithGOT.View
{
	/// <summary>
	/// Interaction logic for CommunicateWithGOTView.xaml
	/// </summary>
	public partial class CommunicateWithGOTView : Window, IComponentConnector
	{

		public CommunicateWithGOTView(CommunicateWithGOTViewModel cwgViewModel)
		{
			InitializeComponent();
			DataContext = cwgViewModel;
			cwgViewModel.WaitCursorStartEventHandler += OnWaitCursor;
			cwgViewModel.WaitCursorEndEventHandler += OnWaitCursorEnd;
			// Cancelling every paste means the password box accepts only typed input.
			DataObject.AddPastingHandler(txtDataPassword, OnPaste);
		}

		private void OnPaste(object sender, DataObjectPastingEventArgs e)
		{
			e.CancelCommand();
		}

		private void OnWaitCursorEnd(object sender, EventArgs e)
		{
			CustomService.CloseWaitCursorCWG();
		}

		private void OnWaitCursor(object sender, EventArgs e)
		{
            // DataContext is read back and cast on each call, so it must still be the view model
            // given to the constructor.
            ProgressIndicatorViewModelCWG progressIndicatorViewModelCWG = ((CommunicateWithGOTViewModel)DataContext).ProgressIndicatorViewModelCWG;
			CustomService.ShowWaitCursor(this, progressIndicatorViewModelCWG);
		}

		private void txtDestination_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
		{

			// Pushing the source on every text change keeps the view model current while the user
			// types.
			var bindingExpression = ((System.Windows.Controls.TextBox)sender).GetBindingExpression(System.Windows.Controls.TextBox.TextProperty);
			bindingExpression.UpdateSource();
			// The caret is moved to the end only when the binding still reports a pending change
			// after the push.
			if (bindingExpression.IsDirty)
			{
				//Update cursor position to last char index
				txtDestination.CaretIndex = txtDestination.Text.Length;
			}
		}

		private void btnSelectResourceFiles_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

		private void btnBrowse_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

		private void btnRead_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

		private void Button_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

		private void btnDefaultSettings_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

		private void btnClose_PreviewKeyDown(object sender, KeyEventArgs e)
		{
            DisableArrowKeys(e);
        }

        private void DisableArrowKeys(KeyEventArgs e)
        {
            try
            {
                // With Alt held, WPF reports Key.System and puts the real key in SystemKey, so
                // Alt+arrow is caught too.
                Key key = e.Key == Key.System ? e.SystemKey : e.Key;
                if (key == Key.Right || key == Key.Down || key == Key.Left || key == Key.Up)
                {
                    e.Handled = true;  // Disable arrow keys
                }
            }
            catch (Exception ex)
            {
                Logger.Logger.Log(ex);
            }
        }
    }
}
