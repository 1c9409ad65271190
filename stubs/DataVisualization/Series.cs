// Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's assembly of that name is an empty shell): the
// series of a chart and their data points, added one by one or bound to the rows of a data source.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class Series : ChartNamedElement
    {
        readonly Dictionary<string, string> customProperties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        SeriesChartType chartType = SeriesChartType.Column;

        public Series() : this("")
        {
        }

        public Series(string name)
        {
            Name = name;
            Points = new DataPointCollection(this);
        }

        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";

        public SeriesChartType ChartType
        {
            get { return chartType; }
            set { chartType = value; Changed(); }
        }

        /// <summary>The custom properties as "Name=Value, Name=Value".</summary>
        public string CustomProperties
        {
            get { return string.Join(", ", customProperties.Select(p => p.Key + "=" + p.Value)); }
            set
            {
                customProperties.Clear();
                foreach (string pair in value.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] parts = pair.Split('=');
                    customProperties[parts[0].Trim()] = parts.Length > 1 ? parts[1].Trim() : "";
                }
                Changed();
            }
        }

        /// <summary>A custom property (for example PieLabelStyle: Inside, Outside, Disabled); "" if not set.</summary>
        public string this[string name]
        {
            get { return customProperties.TryGetValue(name, out string value) ? value : ""; }
            set { customProperties[name] = value; Changed(); }
        }

        public int MarkerSize { get; set; } = 5;
        public int YValuesPerPoint { get; set; } = 1;
        /// <summary>Column of the chart's DataSource that gives the X values.</summary>
        public string XValueMember { get; set; } = "";
        /// <summary>Columns of the chart's DataSource that give the Y values, separated by commas.</summary>
        public string YValueMembers { get; set; } = "";
        /// <summary>Time: the X values are times, shown on a time axis.</summary>
        public ChartValueType XValueType { get; set; }
        public ChartValueType YValueType { get; set; }
        public DataPointCollection Points { get; }
        /// <summary>Tool tip of the points; #VALY stands for the Y value, #AXISLABEL for the point's label.</summary>
        public string ToolTip { get; set; } = "";
    }

    public class DataPoint
    {
        internal Series Series;

        /// <summary>X value; a time as OLE automation date; 0 for a point with a text label.</summary>
        public double XValue { get; set; }
        public double[] YValues { get; set; } = new double[0];
        public string AxisLabel { get; set; } = "";
        public string ToolTip { get; set; } = "";

        /// <summary>A text X value becomes the axis label (the point keeps X 0), a time its OLE automation date.</summary>
        internal void SetX(object x)
        {
            if (x is string text)
                AxisLabel = text;
            else
                XValue = DataPointCollection.Number(x);
        }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        readonly Series series;

        internal DataPointCollection(Series series)
        {
            this.series = series;
        }

        /// <summary>Adds a point and returns its index.</summary>
        public int AddXY(object xValue, params object[] yValue)
        {
            var point = new DataPoint { YValues = yValue.Select(Number).ToArray() };
            point.SetX(xValue);
            Add(point);
            return Count - 1;
        }

        /// <summary>
        /// Replaces the points by one point per item of the data source. yFields: columns separated by commas;
        /// otherFields: "Property=Column" pairs separated by commas for the properties ToolTip and AxisLabel.
        /// </summary>
        public void DataBind(IEnumerable dataSource, string xField, string yFields, string otherFields)
        {
            Clear();
            foreach (object item in dataSource)
            {
                var point = new DataPoint { YValues = yFields.Split(',').Select(f => Number(Field(item, f.Trim()))).ToArray() };
                if (!string.IsNullOrEmpty(xField))
                    point.SetX(Field(item, xField));
                foreach (string pair in (otherFields ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] parts = pair.Split('=');
                    string value = Convert.ToString(Field(item, parts[1].Trim()), CultureInfo.CurrentCulture);
                    switch (parts[0].Trim().ToLowerInvariant())
                    {
                        case "tooltip": point.ToolTip = value; break;
                        case "axislabel": point.AxisLabel = value; break;
                        default: throw new ArgumentException("Binding of the point property " + parts[0].Trim() + " is not supported.");
                    }
                }
                Add(point);
            }
        }

        static object Field(object item, string name)
        {
            if (item is DataRow row)
                return row[name];
            PropertyDescriptor property = TypeDescriptor.GetProperties(item).Find(name, true);
            if (property == null)
                throw new ArgumentException("The data source has no column " + name + ".");
            return property.GetValue(item);
        }

        /// <summary>A value as a number: times as OLE automation dates, empty values as 0.</summary>
        internal static double Number(object value)
        {
            if (value == null || value is DBNull)
                return 0;
            if (value is DateTime time)
                return time.ToOADate();
            return Convert.ToDouble(value, CultureInfo.CurrentCulture);
        }

        protected override void InsertItem(int index, DataPoint item)
        {
            item.Series = series;
            base.InsertItem(index, item);
            series.Changed();
        }

        protected override void SetItem(int index, DataPoint item)
        {
            item.Series = series;
            base.SetItem(index, item);
            series.Changed();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            series.Changed();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            series.Changed();
        }
    }
}
