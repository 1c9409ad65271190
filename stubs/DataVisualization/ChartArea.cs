// Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's assembly of that name is an empty shell): the
// chart areas with their axes and cursors, the legends and the enums that 011_MES4's chart forms and designers set.
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum ChartColorPalette { None, BrightPastel }

    public enum SeriesChartType { Point, Line, Spline, Bar, Column, Area, Pie, Candlestick }

    public enum ChartValueType { Auto, Int32, Time }

    public enum IntervalAutoMode { FixedCount, VariableCount }

    public enum LegendStyle { Column, Row, Table }

    public enum Docking { Top, Right, Bottom, Left }

    public enum DateTimeIntervalType { Auto, Seconds }

    public enum AxisEnabled { Auto, True, False }

    [Flags]
    public enum AreaAlignmentOrientations { None = 0, Vertical = 1, Horizontal = 2, All = Vertical | Horizontal }

    public enum LightStyle { None, Simplistic, Realistic }

    /// <summary>A part of a chart: the chart it belongs to redraws when it changes.</summary>
    public abstract class ChartElement
    {
        internal Chart Chart;

        internal void Changed()
        {
            Chart?.Invalidate();
        }
    }

    /// <summary>A chart element that the chart's collections find by its name.</summary>
    public abstract class ChartNamedElement : ChartElement
    {
        public string Name { get; set; } = "";
    }

    /// <summary>The plot area of a chart. The chart draws its series in its first area.</summary>
    public class ChartArea : ChartNamedElement
    {
        public ChartArea()
        {
            Area3DStyle = new ChartArea3DStyle(this);
        }

        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Axis AxisX2 { get; } = new Axis();
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
        public ChartArea3DStyle Area3DStyle { get; }
        /// <summary>Empty: white.</summary>
        public Color BackColor { get; set; }
        /// <summary>Aligns several areas with each other; a chart here has one area.</summary>
        public AreaAlignmentOrientations AlignmentOrientation { get; set; } = AreaAlignmentOrientations.Vertical;
        public int ShadowOffset { get; set; }
        /// <summary>Width of the area's border, which is drawn only with a border style (none is set here).</summary>
        public int BorderWidth { get; set; } = 1;
    }

    public class Axis
    {
        public AxisEnabled Enabled { get; set; }
        public IntervalAutoMode IntervalAutoMode { get; set; }
        public AxisScaleView ScaleView { get; } = new AxisScaleView();
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public Grid MajorGrid { get; } = new Grid();
        /// <summary>Largest share of the area, in percent, that the labels may take.</summary>
        public float MaximumAutoSize { get; set; } = 75;
        /// <summary>Font of the axis title (the charts here set no title).</summary>
        public Font TitleFont { get; set; }
        /// <summary>NaN: from the data.</summary>
        public double Maximum { get; set; } = double.NaN;
        /// <summary>NaN: from the data.</summary>
        public double Minimum { get; set; } = double.NaN;
        /// <summary>Distance of the grid lines and labels; 0: from the data.</summary>
        public double Interval { get; set; }
    }

    public class AxisScaleView
    {
        /// <summary>Whether a user's selection on the axis zooms into it.</summary>
        public bool Zoomable { get; set; } = true;
    }

    public class LabelStyle
    {
        /// <summary>0: the axis' interval.</summary>
        public double Interval { get; set; }
        public DateTimeIntervalType IntervalType { get; set; }
        /// <summary>.NET format of the labels (numbers or times); empty: chosen from the data.</summary>
        public string Format { get; set; } = "";
    }

    public class Grid
    {
        public Color LineColor { get; set; } = Color.Black;
    }

    /// <summary>
    /// The cursor of an axis: with IsUserEnabled a click puts it on the clicked value (a line), with
    /// IsUserSelectionEnabled a drag selects a range, which zooms in where the axis' ScaleView is zoomable.
    /// </summary>
    public class Cursor
    {
        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
        /// <summary>The unit the cursor snaps to: seconds of a time axis, or whole values (Auto).</summary>
        public DateTimeIntervalType IntervalType { get; set; }
        /// <summary>NaN: not placed yet.</summary>
        public double Position { get; set; } = double.NaN;
    }

    /// <summary>3D look of an area: here shaded bars and pie slices, lit from the upper left.</summary>
    public class ChartArea3DStyle
    {
        readonly ChartArea area;
        bool enable3D;

        internal ChartArea3DStyle(ChartArea area)
        {
            this.area = area;
        }

        public bool Enable3D
        {
            get { return enable3D; }
            set { enable3D = value; area.Changed(); }
        }

        public LightStyle LightStyle { get; set; } = LightStyle.Simplistic;
        /// <summary>Thickness of the 3D walls.</summary>
        public int WallWidth { get; set; } = 7;
    }

    public class Legend : ChartNamedElement
    {
        public Docking Docking { get; set; } = Docking.Right;
        public LegendStyle LegendStyle { get; set; } = LegendStyle.Table;
        /// <summary>Space between the columns of a table legend, in percent of the font size.</summary>
        public int ItemColumnSpacing { get; set; } = 50;
        /// <summary>Font of the legend title (the charts here set no title).</summary>
        public Font TitleFont { get; set; }
        /// <summary>Empty: white.</summary>
        public Color BackColor { get; set; }
    }
}
