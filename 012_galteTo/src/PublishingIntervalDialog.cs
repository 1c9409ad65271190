/*
 * Edits a subscription's publishing interval in a fixed-size dialog. The constructor copies the
 * current interval into a spin box that shows whole milliseconds. OK writes the value to the
 * subscription and calls Modify, and the dialog closes only if both succeed. On failure it stays
 * open and shows the error in its title.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NormeTra.UaClient;

namespace galteTo
{
    /// <summary>
    /// Changes the publishing interval of the subscription; OK sends it to the server and shows the revised value.
    /// </summary>
    public class PublishingIntervalDialog : Form
    {
        private Subscription m_Subscription;
        private NumericUpDown m_interval;

        public PublishingIntervalDialog(Subscription subscription)
        {
            m_Subscription = subscription;

            Text = "Publishing Interval";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(300, 80);

            m_interval = new NumericUpDown { Location = new Point(130, 12), Size = new Size(158, 20), Maximum = Decimal.MaxValue, DecimalPlaces = 0 };
            // Math.Min keeps an interval above Decimal.MaxValue from throwing when it is cast to
            // decimal.
            m_interval.Value = (decimal)Math.Min(subscription.PublishingInterval, (double)Decimal.MaxValue);
            // OK has no DialogResult, so neither a click nor Enter (through AcceptButton) closes
            // the form by itself. Ok_Click decides that.
            Button ok = new Button { Text = "OK", Location = new Point(132, 46), Size = new Size(75, 24) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(213, 46), Size = new Size(75, 24) };
            ok.Click += Ok_Click;
            cancel.Click += (sender, e) => Close();

            Controls.Add(new Label { Text = "Interval (ms):", Location = new Point(12, 15), AutoSize = true });
            Controls.AddRange(new Control[] { m_interval, ok, cancel });

            AcceptButton = ok;
            CancelButton = cancel;
        }

        private void Ok_Click(object sender, EventArgs e)
        {
            try
            {
                m_Subscription.PublishingInterval = (double)m_interval.Value;
                m_Subscription.Modify();
                Close();
            }
            catch (Exception exception)
            {
                // The box is reloaded from whatever interval the subscription holds after the
                // failed call. The message goes into the title bar because the dialog has no
                // status line.
                m_interval.Value = (decimal)m_Subscription.PublishingInterval;
                Text = exception.Message;
            }
        }
    }
}
