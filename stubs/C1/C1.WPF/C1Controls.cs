// Stand-in for the ComponentOne WPF input controls (C1MaskedTextBox, C1NumericBox, C1DatePicker,
// C1TimeEditor), which are not served. Plain WPF controls with the members 010_MelbeFen calls.
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.componentone.com/winfx/2006/xaml", "C1.WPF")]
[assembly: XmlnsDefinition("http://schemas.componentone.com/winfx/2006/xaml", "C1.WPF.DateTimeEditors")]

namespace C1.WPF
{
    /// <summary>Old and new value of a changed property.</summary>
    public class PropertyChangedEventArgs<T> : EventArgs
    {
        public PropertyChangedEventArgs(T oldValue, T newValue)
        {
            OldValue = oldValue;
            NewValue = newValue;
        }

        public T OldValue { get; }
        public T NewValue { get; }
    }

    /// <summary>Text box used as the editing part ("TextBox") of the date and time editors.</summary>
    public class C1MaskedTextBox : TextBox
    {
    }

    /// <summary>Numeric text box with a range and a ValueChanged event.</summary>
    public class C1NumericBox : TextBox
    {
        /// <summary>Value is a dependency property, so views can bind it (two-way by default).</summary>
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(double), typeof(C1NumericBox),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnValueChanged));

        public double Minimum { get; set; } = double.MinValue;
        public double Maximum { get; set; } = double.MaxValue;

        public event EventHandler<PropertyChangedEventArgs<double>> ValueChanged;

        public double Value
        {
            get { return (double)GetValue(ValueProperty); }
            set { SetValue(ValueProperty, value); }
        }

        private static void OnValueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var box = (C1NumericBox)d;
            box.Text = ((double)e.NewValue).ToString(CultureInfo.CurrentCulture);
            box.ValueChanged?.Invoke(box, new PropertyChangedEventArgs<double>((double)e.OldValue, (double)e.NewValue));
        }

        protected override void OnLostFocus(RoutedEventArgs e)
        {
            base.OnLostFocus(e);
            if (double.TryParse(Text, NumberStyles.Float, CultureInfo.CurrentCulture, out double parsed))
            {
                Value = parsed;
            }
            else
            {
                Text = Value.ToString(CultureInfo.CurrentCulture);
            }
        }
    }
}

namespace C1.WPF.DateTimeEditors
{
    using C1.WPF;

    /// <summary>Date picker whose template holds a C1MaskedTextBox named "TextBox".</summary>
    public class C1DatePicker : DatePicker
    {
        static C1DatePicker()
        {
            var textBox = new FrameworkElementFactory(typeof(C1MaskedTextBox), "TextBox");
            textBox.SetBinding(TextBox.TextProperty, new System.Windows.Data.Binding(nameof(Text)) { RelativeSource = System.Windows.Data.RelativeSource.TemplatedParent, Mode = System.Windows.Data.BindingMode.TwoWay });
            TemplateProperty.OverrideMetadata(typeof(C1DatePicker), new FrameworkPropertyMetadata(new ControlTemplate(typeof(C1DatePicker)) { VisualTree = textBox }));
        }

        public string CustomFormat { get; set; } = "d";

        /// <summary>Takes the typed text as the selected date.</summary>
        public void FinalizeEditing()
        {
            if (DateTime.TryParse(Text, CultureInfo.CurrentCulture, DateTimeStyles.None, out DateTime parsed))
            {
                SelectedDate = parsed.Date;
            }
        }
    }

    /// <summary>Time-of-day editor whose template holds a C1MaskedTextBox named "TextBox".</summary>
    public class C1TimeEditor : Control
    {
        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(TimeSpan?), typeof(C1TimeEditor), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        static C1TimeEditor()
        {
            var textBox = new FrameworkElementFactory(typeof(C1MaskedTextBox), "TextBox");
            textBox.SetBinding(TextBox.TextProperty, new System.Windows.Data.Binding(nameof(Value)) { RelativeSource = System.Windows.Data.RelativeSource.TemplatedParent, Mode = System.Windows.Data.BindingMode.TwoWay });
            TemplateProperty.OverrideMetadata(typeof(C1TimeEditor), new FrameworkPropertyMetadata(new ControlTemplate(typeof(C1TimeEditor)) { VisualTree = textBox }));
        }

        public TimeSpan? Value
        {
            get { return (TimeSpan?)GetValue(ValueProperty); }
            set { SetValue(ValueProperty, value); }
        }
    }
}
