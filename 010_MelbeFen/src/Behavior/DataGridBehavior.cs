using System.Windows.Controls;
using System.Windows.Interactivity;
using MelbeFen.StatusView.ViewModel;

namespace MelbeFen.Behavior
{
    /// <summary>
    /// A Behavior added to Datagrid.
    /// Behavior monitors the event LoadingRow in Datagrid.
    /// </summary>
    public class DataGridBehavior : Behavior<DataGrid>
    {
        /// <summary>
        /// overrides
        /// </summary>
        protected override void OnAttached()
        {
            base.OnAttached();
            this.AssociatedObject.LoadingRow += AssociatedObject_LoadingRow;
        }

        /// <summary>
        /// overrides
        /// </summary>
        protected override void OnDetaching()
        {
            this.AssociatedObject.LoadingRow -= AssociatedObject_LoadingRow;
            base.OnDetaching();
        }

        private void AssociatedObject_LoadingRow(object sender, System.Windows.Controls.DataGridRowEventArgs e)
        {
            //In a datagrid if new row is added,set the currently added row in view.
            if (StatusViewModel.IsNewRowAdded)
            {
                StatusViewModel.IsNewRowAdded = false;
                // Scrolls to the first item, so newly added rows are expected at index 0; an empty
                // Items collection would throw here.
                this.AssociatedObject.ScrollIntoView(AssociatedObject.Items[0]);
            }
        }
    }
}
