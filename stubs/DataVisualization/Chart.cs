// Stand-in for the WinForms chart control of System.Windows.Forms.DataVisualization.Charting (Mono's assembly of that
// name is an empty shell): the members that 011_MES4's chart forms call. ZedGraph's control draws the series of the
// first chart area (bars, columns, lines, splines, areas, points, pie slices, candlestick high-low lines), the legend,
// the cursors and the tool tips. The cursors' selection and its zoom are drawn here: ZedGraph's own zoom frame needs
// gdi32, which Mono lacks.
using System.Collections;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using ZedGraph;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Mirrors the .NET chart control on top of ZedGraph. On each paint it first binds a data
    /// source that changed into the series, then clears the ZedGraph pane and rebuilds it from the
    /// first area, the first legend and every series, so the chart's own objects hold the state and
    /// the pane only shows them. The element collections call back into the chart on each change so
    /// that it redraws, and a series change also marks the data for binding again; clearing the
    /// series drops the zoom. A selection zooms through ZedGraph's zoom stack and is undone from
    /// its context menu, where the .NET chart offers a scroll bar with a zoom-reset button. Nothing
    /// is painted between BeginInit and EndInit.
    /// </summary>
    public class Chart : ZedGraphControl, ISupportInitialize
    {
        /// <summary>
        /// Any Palette other than None draws from these ten colors, while the .NET chart gives each
        /// of its palettes colors of its own.
        /// </summary>
        static readonly Color[] DefaultColors =
        {
            Color.SteelBlue, Color.Orange, Color.IndianRed, Color.SeaGreen, Color.MediumPurple, Color.Goldenrod,
            Color.LightSkyBlue, Color.Sienna, Color.SlateGray, Color.YellowGreen
        };

        object dataSource;
        bool bound = true;
        bool initializing;
        // The cursors and axes of the first area drawn across and upright (a bar chart lies on its side).
        Cursor acrossCursor = new Cursor(), uprightCursor = new Cursor();
        Axis acrossAxis = new Axis(), uprightAxis = new Axis();
        // The pixels a selection with the mouse runs between; null: none.
        Point? selectionStart;
        Point selectionEnd;

        public Chart()
        {
            ChartAreas = new ChartNamedElementCollection<ChartArea>(this);
            Legends = new ChartNamedElementCollection<Legend>(this);
            Series = new SeriesCollection(this);
            BackColor = Color.White;
            IsShowPointValues = true;
            IsEnableHZoom = IsEnableVZoom = IsEnableWheelZoom = IsEnableHPan = IsEnableVPan = false;
            PointValueEvent += PointToolTip;
            ContextMenuBuilder += KeepZoomItems;
        }

        public ChartNamedElementCollection<ChartArea> ChartAreas { get; }
        public ChartNamedElementCollection<Legend> Legends { get; }
        public SeriesCollection Series { get; }
        /// <summary>None: the series (the points of a pie) take PaletteCustomColors in turn.</summary>
        public ChartColorPalette Palette { get; set; } = ChartColorPalette.BrightPastel;
        public Color[] PaletteCustomColors { get; set; } = new Color[0];

        /// <summary>
        /// Rows (a DataTable, a view or any list) that the series with YValueMembers take their points from, one
        /// point per row; bound when the chart is drawn next.
        /// </summary>
        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; bound = false; Invalidate(); }
        }

        public void BeginInit()
        {
            initializing = true;
        }

        public void EndInit()
        {
            initializing = false;
            Invalidate();
        }

        internal void SeriesChanged(bool cleared)
        {
            bound = false;
            // A disposed control has no pane.
            if (cleared && GraphPane != null)
                GraphPane.ZoomStack.Clear();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (initializing)
                return;
            if (!bound && dataSource != null)
                BindData();
            bound = true;
            Render(e.Graphics);
            base.OnPaint(e);
        }

        void BindData()
        {
            IEnumerable rows = dataSource is IListSource source ? source.GetList() : (IEnumerable)dataSource;
            foreach (Series series in Series.Where(s => s.YValueMembers != ""))
                series.Points.DataBind(rows, series.XValueMember, series.YValueMembers, null);
        }

        Color PaletteColor(int index)
        {
            Color[] colors = Palette == ChartColorPalette.None && PaletteCustomColors.Length > 0 ? PaletteCustomColors : DefaultColors;
            return colors[index % colors.Length];
        }

        /// <summary>Builds the ZedGraph pane from the first area, the first legend and the series.</summary>
        void Render(Graphics graphics)
        {
            GraphPane pane = GraphPane;
            ChartArea area = ChartAreas.Count > 0 ? ChartAreas[0] : new ChartArea();
            pane.CurveList.Clear();
            pane.GraphObjList.Clear();
            pane.Title.IsVisible = false;
            pane.XAxis.Title.IsVisible = false;
            pane.YAxis.Title.IsVisible = false;
            pane.Border.IsVisible = false;
            pane.Fill = new Fill(BackColor);
            pane.Chart.Fill = new Fill(area.BackColor.IsEmpty ? Color.White : area.BackColor);
            pane.Legend.IsVisible = Legends.Count > 0;
            if (Legends.Count > 0)
            {
                Legend legend = Legends[0];
                pane.Legend.Position = legend.Docking == Docking.Top ? LegendPos.Top
                    : legend.Docking == Docking.Bottom ? LegendPos.Bottom
                    : legend.Docking == Docking.Left ? LegendPos.Left : LegendPos.Right;
                pane.Legend.IsHStack = legend.LegendStyle != LegendStyle.Column;
                pane.Legend.Fill = new Fill(legend.BackColor.IsEmpty ? Color.White : legend.BackColor);
                pane.Legend.Border.IsVisible = false;
            }

            // A bar chart lies on its side: its X axis (the categories) is drawn upright.
            bool sideways = Series.Any(s => s.ChartType == SeriesChartType.Bar);
            pane.BarSettings.Base = sideways ? BarBase.Y : BarBase.X;
            ZedGraph.Axis categoryAxis = sideways ? (ZedGraph.Axis)pane.YAxis : pane.XAxis;
            ZedGraph.Axis valueAxis = sideways ? (ZedGraph.Axis)pane.XAxis : pane.YAxis;
            // The .NET chart draws a 3D area in perspective; here 3D only turns on the gradient
            // fills of bars and pie slices.
            bool shaded = area.Area3DStyle.Enable3D && area.Area3DStyle.LightStyle != LightStyle.None;
            string[] labels = null;
            bool times = false;
            for (int i = 0; i < Series.Count; i++)
            {
                Series series = Series[i];
                Color color = PaletteColor(i);
                // Points whose X values are all 0 (text X values) are placed 1, 2, 3 ... and labelled with their text.
                bool indexed = series.Points.All(p => p.XValue == 0);
                if (indexed && labels == null && series.Points.Any(p => p.AxisLabel != ""))
                    labels = series.Points.Select(p => p.AxisLabel).ToArray();
                times |= series.XValueType == ChartValueType.Time;
                var points = new PointPairList();
                for (int j = 0; j < series.Points.Count; j++)
                {
                    DataPoint point = series.Points[j];
                    double x = indexed ? j + 1 : point.XValue;
                    double y = point.YValues.Length > 0 ? point.YValues[0] : 0;
                    double low = point.YValues.Length > 1 ? point.YValues[1] : 0;
                    points.Add(sideways ? new PointPair(y, x) : new PointPair(x, y, low));
                }

                CurveItem curve;
                switch (series.ChartType)
                {
                    case SeriesChartType.Pie:
                        for (int j = 0; j < series.Points.Count; j++)
                        {
                            DataPoint point = series.Points[j];
                            double value = point.YValues.Length > 0 ? point.YValues[0] : 0;
                            string label = point.AxisLabel != "" ? point.AxisLabel : value.ToString(CultureInfo.CurrentCulture);
                            PieItem slice = pane.AddPieSlice(value, PaletteColor(j), 0, label);
                            // The .NET chart also reads Inside and Outside from this property to
                            // place the labels; here any value but Disabled only shows the name
                            // label.
                            slice.LabelType = series["PieLabelStyle"].Equals("Disabled", StringComparison.OrdinalIgnoreCase) ? PieLabelType.None : PieLabelType.Name;
                            if (shaded)
                                slice.Fill = new Fill(Color.White, PaletteColor(j), 45f);
                            slice.Tag = point;
                        }
                        continue;
                    case SeriesChartType.Bar:
                    case SeriesChartType.Column:
                        BarItem bar = pane.AddBar(series.Name, points, color);
                        bar.Bar.Fill = shaded ? new Fill(Color.White, color, 45f) : new Fill(color);
                        curve = bar;
                        break;
                    // A .NET candlestick takes four Y values (high, low, open, close) and draws a
                    // body between open and close; here only the first two Y values are read and
                    // drawn as an error bar, a plain high-low line.
                    case SeriesChartType.Candlestick:
                        curve = pane.AddErrorBar(series.Name, points, color);
                        break;
                    default:
                        LineItem line = pane.AddCurve(series.Name, points, color,
                            series.ChartType == SeriesChartType.Point ? SymbolType.Circle : SymbolType.None);
                        line.Line.IsVisible = series.ChartType != SeriesChartType.Point;
                        line.Line.IsSmooth = series.ChartType == SeriesChartType.Spline;
                        if (series.ChartType == SeriesChartType.Area)
                            line.Line.Fill = new Fill(color);
                        line.Symbol.Size = series.MarkerSize;
                        line.Symbol.Fill = new Fill(color);
                        curve = line;
                        break;
                }
                curve.Tag = series;
            }

            valueAxis.Type = AxisType.Linear;
            categoryAxis.Type = labels != null ? AxisType.Text : times ? AxisType.Date : AxisType.Linear;
            categoryAxis.Scale.TextLabels = labels;
            bool zoomed = !pane.ZoomStack.IsEmpty;
            ApplyAxis(categoryAxis, area.AxisX, zoomed);
            ApplyAxis(valueAxis, area.AxisY, zoomed);

            acrossCursor = sideways ? area.CursorY : area.CursorX;
            uprightCursor = sideways ? area.CursorX : area.CursorY;
            acrossAxis = sideways ? area.AxisY : area.AxisX;
            uprightAxis = sideways ? area.AxisX : area.AxisY;
            // ZedGraph's menu holds the way back out of a zoom.
            IsShowContextMenu = zoomed;
            if (selectionStart != null)
                pane.GraphObjList.Add(SelectionBand(pane.Chart.Rect, selectionStart.Value, selectionEnd));
            if (area.CursorX.IsUserEnabled && !double.IsNaN(area.CursorX.Position))
                pane.GraphObjList.Add(new LineObj(Color.Red, area.CursorX.Position, 0, area.CursorX.Position, 1)
                    { Location = { CoordinateFrame = CoordType.XScaleYChartFraction } });
            if (area.CursorY.IsUserEnabled && !double.IsNaN(area.CursorY.Position))
                pane.GraphObjList.Add(new LineObj(Color.Red, 0, area.CursorY.Position, 1, area.CursorY.Position)
                    { Location = { CoordinateFrame = CoordType.XChartFractionYScale } });
            pane.AxisChange(graphics);
        }

        static void ApplyAxis(ZedGraph.Axis axis, Axis settings, bool zoomed)
        {
            axis.IsVisible = settings.Enabled != AxisEnabled.False;
            axis.MajorGrid.IsVisible = true;
            axis.MajorGrid.Color = settings.MajorGrid.LineColor;
            axis.MajorGrid.DashOff = 0;
            if (settings.LabelStyle.Format != "")
                axis.Scale.Format = settings.LabelStyle.Format;
            else
                axis.Scale.FormatAuto = true;
            if (zoomed)
                return;
            axis.Scale.MinAuto = double.IsNaN(settings.Minimum);
            if (!axis.Scale.MinAuto)
                axis.Scale.Min = settings.Minimum;
            axis.Scale.MaxAuto = double.IsNaN(settings.Maximum);
            if (!axis.Scale.MaxAuto)
                axis.Scale.Max = settings.Maximum;
            axis.Scale.MajorStepAuto = settings.Interval == 0;
            if (!axis.Scale.MajorStepAuto)
                axis.Scale.MajorStep = settings.Interval;
        }

        /// <summary>The selected range of the cursors with selection (the whole plot across a cursor without).</summary>
        BoxObj SelectionBand(RectangleF plot, Point start, Point end)
        {
            float left = acrossCursor.IsUserSelectionEnabled ? Math.Min(start.X, end.X) : plot.Left;
            float right = acrossCursor.IsUserSelectionEnabled ? Math.Max(start.X, end.X) : plot.Right;
            float top = uprightCursor.IsUserSelectionEnabled ? Math.Min(start.Y, end.Y) : plot.Top;
            float bottom = uprightCursor.IsUserSelectionEnabled ? Math.Max(start.Y, end.Y) : plot.Bottom;
            var band = new BoxObj((left - plot.Left) / plot.Width, (top - plot.Top) / plot.Height,
                (right - left) / plot.Width, (bottom - top) / plot.Height, Color.Empty, Color.FromArgb(80, Color.Gray));
            band.Location.CoordinateFrame = CoordType.ChartFraction;
            band.Border.IsVisible = false;
            band.ZOrder = ZOrder.E_BehindCurves;
            return band;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left && (acrossCursor.IsUserSelectionEnabled || uprightCursor.IsUserSelectionEnabled)
                && GraphPane.Chart.Rect.Contains(e.Location))
                selectionStart = selectionEnd = e.Location;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (selectionStart == null)
                return;
            selectionEnd = e.Location;
            Invalidate();
        }

        /// <summary>The end of a selection: the axes whose view is zoomable show the selected range.</summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (selectionStart == null)
                return;
            Point start = selectionStart.Value;
            selectionStart = null;
            bool across = acrossCursor.IsUserSelectionEnabled && acrossAxis.ScaleView.Zoomable && start.X != e.X;
            bool upright = uprightCursor.IsUserSelectionEnabled && uprightAxis.ScaleView.Zoomable && start.Y != e.Y;
            if (across || upright)
            {
                GraphPane pane = GraphPane;
                pane.ZoomStack.Push(pane, ZoomState.StateType.Zoom);
                IsShowContextMenu = true;
                pane.ReverseTransform(start, out double x1, out double y1);
                pane.ReverseTransform(e.Location, out double x2, out double y2);
                if (across)
                {
                    pane.XAxis.Scale.Min = Math.Min(x1, x2);
                    pane.XAxis.Scale.Max = Math.Max(x1, x2);
                }
                if (upright)
                {
                    pane.YAxis.Scale.Min = Math.Min(y1, y2);
                    pane.YAxis.Scale.Max = Math.Max(y1, y2);
                }
            }
            Invalidate();
        }

        /// <summary>Of ZedGraph's menu only the way back out of a zoom (its copy, save and print are no part of a chart).</summary>
        static void KeepZoomItems(ZedGraphControl sender, ContextMenuStrip menu, Point point, ZedGraphControl.ContextMenuObjectState state)
        {
            foreach (ToolStripItem item in menu.Items.Cast<ToolStripItem>().ToArray())
                if (item.Name != "unzoom" && item.Name != "undo_all")
                    menu.Items.Remove(item);
        }

        /// <summary>A click places the cursors of the first area on the clicked values (snapped to their unit).</summary>
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Button != MouseButtons.Left || ChartAreas.Count == 0 || !GraphPane.Chart.Rect.Contains(e.Location))
                return;
            GraphPane.ReverseTransform(e.Location, out double x, out double y);
            ChartArea area = ChartAreas[0];
            if (area.CursorX.IsUserEnabled)
                area.CursorX.Position = Snap(x, area.CursorX.IntervalType);
            if (area.CursorY.IsUserEnabled)
                area.CursorY.Position = Snap(y, area.CursorY.IntervalType);
            Invalidate();
        }

        static double Snap(double value, DateTimeIntervalType unit)
        {
            const double SecondsPerDay = 86400;
            return unit == DateTimeIntervalType.Seconds ? Math.Round(value * SecondsPerDay) / SecondsPerDay : Math.Round(value);
        }

        string PointToolTip(ZedGraphControl sender, GraphPane pane, CurveItem curve, int index)
        {
            DataPoint point = curve.Tag as DataPoint ?? ((Series)curve.Tag).Points[index];
            string text = point.ToolTip != "" ? point.ToolTip : point.Series.ToolTip;
            string y = point.YValues.Length > 0 ? point.YValues[0].ToString(CultureInfo.CurrentCulture) : "";
            // Only #VALY, #AXISLABEL and a written \n are replaced; other keywords of the .NET
            // chart, such as #VALX or #SERIESNAME, stay as written.
            return text.Replace("#VALY", y).Replace("#AXISLABEL", point.AxisLabel).Replace("\\n", Environment.NewLine);
        }
    }

    /// <summary>Chart areas, legends or series of a chart, by index or by name; names are unique.</summary>
    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        internal readonly Chart Chart;

        internal ChartNamedElementCollection(Chart chart)
        {
            Chart = chart;
        }

        public T this[string name]
        {
            get
            {
                T item = this.FirstOrDefault(i => i.Name == name);
                if (item == null)
                    throw new ArgumentException("The chart has no element named '" + name + "'.");
                return item;
            }
        }

        protected override void InsertItem(int index, T item)
        {
            if (this.Any(i => i.Name == item.Name))
                throw new ArgumentException("A chart element named '" + item.Name + "' already exists.");
            item.Chart = Chart;
            base.InsertItem(index, item);
            Changed(false);
        }

        protected override void SetItem(int index, T item)
        {
            item.Chart = Chart;
            base.SetItem(index, item);
            Changed(false);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Chart = null;
            base.RemoveItem(index);
            Changed(false);
        }

        protected override void ClearItems()
        {
            foreach (T item in this)
                item.Chart = null;
            base.ClearItems();
            Changed(true);
        }

        internal virtual void Changed(bool cleared)
        {
            Chart.Invalidate();
        }
    }

    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        internal SeriesCollection(Chart chart) : base(chart)
        {
        }

        public Series Add(string name)
        {
            var series = new Series(name);
            Add(series);
            return series;
        }

        /// <summary>New series bind to the data source when the chart is drawn next; a cleared chart leaves its zoom.</summary>
        internal override void Changed(bool cleared)
        {
            Chart.SeriesChanged(cleared);
        }
    }
}
