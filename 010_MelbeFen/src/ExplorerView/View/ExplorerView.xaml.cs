/*
 * Code-behind for a GridView list of directory entries that keeps columns at fixed minimum widths
 * and sorts by clicked headers. A header click picks a direction, sorts the default collection
 * view and swaps the arrow templates, then stores that header and direction in two fields. When
 * the item collection later changes, those fields are read to restore default widths and repeat
 * the same sort. Name sorts through a NaturalOrderComparer set as CustomSort, and the other
 * columns use a single SortDescription. The view model's select-all event is hooked whenever the
 * DataContext changes.
 */
using MelbeFen.ExplorerView.ViewModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace MelbeFen.ExplorerView.View
{
    /// <summary>
    /// Interaction logic for ExplorerView.xaml
    /// </summary>
    public partial class ExplorerView : UserControl
    {
        /// <summary>
        /// Last sorted header, or null before the first click. ListCollectionChanged reads it to
        /// repeat that sort, and the click handler reads it to toggle the direction and remove the
        /// old arrow.
        /// </summary>
        GridViewColumnHeader _lastHeaderClicked = null;
        ListSortDirection _lastDirection = ListSortDirection.Ascending;

        ExplorerViewModel viewModel = new ExplorerViewModel(false);
        public ExplorerView()
        {
            InitializeComponent();

            // handledEventsToo is true, so drags on the header grips still arrive here even after
            // the headers have marked the event handled.
            ExplorertListView.AddHandler(Thumb.DragDeltaEvent, new DragDeltaEventHandler(Thumb_DragDelta), true);
            // ItemsSource is read only once the list has loaded. By then it must be set to a
            // collection that implements INotifyCollectionChanged.
            ExplorertListView.Loaded += (sender,e) => { ((INotifyCollectionChanged) ExplorertListView.ItemsSource).CollectionChanged 
                                          += ListCollectionChanged; };
        }

        /// <summary>
        /// Each collection change puts every known column back to its default width. If a header
        /// was clicked before, its sort runs again with the stored direction unchanged, so new or
        /// replaced items arrive already sorted.
        /// </summary>
        private void ListCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            GridView gv = ExplorertListView.View as GridView;
            if (gv != null)
            {
                foreach (var column in gv.Columns)
                {
                    // Headers are matched against localized resource strings, and a column with
                    // any other text keeps its current width.
                    if (column.Header?.ToString() == Properties.Resources.Name)
                        column.Width = 250;
                    else if (column.Header?.ToString() == Properties.Resources.Size)
                        column.Width = 90;
                    else if (column.Header?.ToString() == Properties.Resources.DateModified)
                        column.Width = 150;
                    else if (column.Header?.ToString() == Properties.Resources.Type)
                        column.Width = 100;

                }

            }

            if (_lastHeaderClicked != null)
            {

                //Get clicked column
                string header = _lastHeaderClicked.Column.Header as string;

                //Sort by column
                if (!string.IsNullOrEmpty(header))
                {
                    if (header == Properties.Resources.Name)
                        CistomSort("Name", _lastDirection);
                    else if (header == Properties.Resources.Type)
                        Sort("Type", _lastDirection);
                    else if (header == Properties.Resources.Size)
                        Sort("Size", _lastDirection);
                    else if (header == "Date Modified" || header == Properties.Resources.DateModified)
                        Sort("DateModified", _lastDirection);
                }
            }
        }

        void Thumb_DragDelta(object sender, DragDeltaEventArgs e)
        {

            // The Thumb is the resize grip inside the header template, and its TemplatedParent is
            // the header being resized.
            GridViewColumnHeader _header = (e.OriginalSource as Thumb).TemplatedParent as GridViewColumnHeader;
            if (_header == null)
            {
                return;
            }
            string header = _header.Column.Header as string;
            if (header == Properties.Resources.Name)
            {
                // The default widths from ListCollectionChanged also act as minimums. Dragging
                // Name to 200 snaps it back to 250, while dragging it to 300 is kept.
                if (_header.Column.ActualWidth < 250)
                    _header.Column.Width = 250;
            }
            else if (header == Properties.Resources.Size)
            {
                if (_header.Column.ActualWidth < 90)
                    _header.Column.Width = 90;
            }
            else if (header == Properties.Resources.DateModified)
            {
                if (_header.Column.ActualWidth < 150)
                    _header.Column.Width = 150;
            }
            else if (header == Properties.Resources.Type)
            {
                if (_header.Column.ActualWidth < 100)
                    _header.Column.Width = 100;
            }

        }

        private void OnDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            ExplorerViewModel explorerViewModel = (ExplorerViewModel)e.NewValue;
            // Subscribes to the select-all event of whichever view model becomes the DataContext.
            explorerViewModel.SelecatAllEvent += ViewModel_SelecatAllEvent;
        }

        /// <summary>
        /// Performs the Select all operation in ExplorerView
        /// </summary>
        /// <param name="sender">The sender object</param>
        /// <param name="e">Event Arguments</param>
        private void ViewModel_SelecatAllEvent(object sender, System.EventArgs e)
        {
            // Focus comes first so the selection is shown as active. The loop then also sets
            // IsSelected1 on every DirInformation in the view model's DirInfos, beside the
            // ListView's own selection.
            ExplorertListView.Focus();
            ExplorertListView.SelectAll();
            foreach (Model.DirInformation info in ((ExplorerViewModel)this.DataContext).DirInfos)
                info.IsSelected1 = true;            
        }

        private void GridViewColumnHeaderClickedHandler(object sender, RoutedEventArgs e)
        {
            GridViewColumnHeader headerClicked =
                      e.OriginalSource as GridViewColumnHeader;

            if (headerClicked != null)
            {
                // Padding-role headers fill the space to the right of the last column and are not
                // sortable.
                if (headerClicked.Role != GridViewColumnHeaderRole.Padding)
                {
                    ListSortDirection direction;
                    // A different header starts ascending, and clicking the same header again
                    // flips the stored direction. So clicking Name three times gives ascending,
                    // descending, ascending.
                    if (headerClicked != _lastHeaderClicked)
                    {
                        direction = ListSortDirection.Ascending;
                    }
                    else
                    {
                        if (_lastDirection == ListSortDirection.Ascending)
                        {
                            direction = ListSortDirection.Descending;
                        }
                        else
                        {
                            direction = ListSortDirection.Ascending;
                        }
                    }

                    //Get clicked column
                    string header = headerClicked.Column.Header as string;

                    //Sort by column
                    if (!string.IsNullOrEmpty(header))
                    {
                        if (header == Properties.Resources.Name)
                            CistomSort("Name", direction);                       
                        else if (header == Properties.Resources.Type)
                            Sort("Type", direction);
                        else if (header == Properties.Resources.Size)
                            Sort("Size", direction);
                        else if (header == "Date Modified" || header == Properties.Resources.DateModified)
                            Sort("DateModified", direction);

                        //Add arrow to header
                        if (direction == ListSortDirection.Ascending)
                        {
                            // The arrow templates come from the ListView's resources, and only the
                            // current header shows one.
                            headerClicked.Column.HeaderTemplate =
                              ExplorertListView.Resources["HeaderTemplateArrowUp"] as DataTemplate;
                        }
                        else
                        {
                            headerClicked.Column.HeaderTemplate =
                              ExplorertListView.Resources["HeaderTemplateArrowDown"] as DataTemplate;
                        }

                        //Remove arrow from previously sorted header 
                        if (_lastHeaderClicked != null && _lastHeaderClicked != headerClicked)
                        {
                            _lastHeaderClicked.Column.HeaderTemplate = null;
                        }

                        // State is saved only for headers with non-empty text, and
                        // ListCollectionChanged repeats exactly this sort.
                        _lastHeaderClicked = headerClicked;
                        _lastDirection = direction;
                    }

                }
            }
        }
        private void CistomSort(string sortBy, ListSortDirection direction)
        {
            // The cast expects the default view of ItemsSource to be a ListCollectionView, the
            // type that offers CustomSort.
            System.Windows.Data.ListCollectionView lcv = (System.Windows.Data.ListCollectionView)System.Windows.Data.CollectionViewSource.GetDefaultView(ExplorertListView.ItemsSource);
            NaturalOrderComparer comp = new NaturalOrderComparer();
            if (direction == ListSortDirection.Ascending)
                comp.Order = System.Windows.Forms.SortOrder.Ascending;
            else
                comp.Order = System.Windows.Forms.SortOrder.Descending;
            // The comparer's Order is mapped from the WPF direction onto the Windows Forms
            // SortOrder it takes. Refresh reorders the view, and Items.Refresh regenerates the
            // displayed rows.
            lcv.CustomSort = comp;
            lcv.Refresh();
            ExplorertListView.Items.Refresh();
        }

        private void Sort(string sortBy, ListSortDirection direction)
        {
            System.ComponentModel.ICollectionView dataView =
              CollectionViewSource.GetDefaultView(ExplorertListView.ItemsSource);

            // Clearing first leaves a single sort key, so a Size sort after a Type sort orders
            // only by Size. The string must name a property of the items.
            dataView.SortDescriptions.Clear();
            SortDescription sd = new SortDescription(sortBy, direction);
            dataView.SortDescriptions.Add(sd);
            dataView.Refresh();
        }

        private void RowListView_OnRequestBringIntoView(object sender, RequestBringIntoViewEventArgs e)
        {
            // Marking the request handled stops the surrounding ScrollViewer from scrolling a row
            // into view, for instance when that row gets focus.
            e.Handled = true;
        }

    }
}
