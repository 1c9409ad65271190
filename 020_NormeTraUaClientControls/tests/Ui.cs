/*
 * Lets the tests drive WinForms controls on the test thread: controls are hosted in a visible
 * form, searched by name or type, and clicked by button text, and waits pump messages. Modal
 * dialogs are answered by a WinForms timer that ticks inside the dialog's own message loop, finds
 * the dialog among the open forms and runs the test's answer on it. Errors in an answer are kept
 * and thrown when the answerer is disposed. Tests run one at a time because they all share the
 * process-wide list of open forms.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace NormeTra.UaClient.Controls.Tests
{
    /// <summary>
    /// Runs the controls on the test thread: shows them in a form, pumps messages while waiting, and answers
    /// the modal dialogs they open (nothing waits on a dialog: unanswered ones are cancelled).
    /// </summary>
    static class Ui
    {
        public static Form Show(Control control)
        {
            // The caller disposes the returned form, and disposing the form also disposes the
            // hosted control.
            Form form = new Form { Width = 600, Height = 400 };
            control.Dock = DockStyle.Fill;
            form.Controls.Add(control);
            form.Show();
            return form;
        }

        public static T Find<T>(Control parent, string name) where T : Control
        {
            // Searches all descendants by Name; Single throws when the name is missing or used
            // twice.
            return (T)parent.Controls.Find(name, true).Single();
        }

        public static IEnumerable<T> FindAll<T>(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                // Depth-first, with each parent before its children; the cast goes through object
                // because T has no Control constraint.
                if (child is T) yield return (T)(object)child;
                foreach (T grandChild in FindAll<T>(child)) yield return grandChild;
            }
        }

        public static void Click(Form form, string buttonText)
        {
            FindAll<Button>(form).Single(button => button.Text == buttonText).PerformClick();
        }

        public static void WaitFor(Func<bool> condition, string what)
        {
            // After 20 s without the condition, the test fails with the given description.
            DateTime deadline = DateTime.UtcNow.AddSeconds(20);

            while (!condition())
            {
                Assert.True(DateTime.UtcNow < deadline, "Timed out waiting for " + what);
                // DoEvents pumps pending messages so the condition can change while the test
                // thread waits.
                Application.DoEvents();
                Thread.Sleep(10);
            }
        }

        /// <summary>
        /// Runs the answer on the first open form of the type once its condition holds; a form still open after
        /// 20 s is cancelled. Dispose stops answering and throws what the answer threw.
        /// </summary>
        public static IDisposable Answer<T>(Func<T, bool> ready, Action<T> answer) where T : Form
        {
            return new Answerer<T>(ready, answer);
        }

        private sealed class Answerer<T> : IDisposable where T : Form
        {
            /// <summary>
            /// A WinForms timer ticks through the message loop on the UI thread, so it still fires
            /// inside a ShowDialog loop on the test thread.
            /// </summary>
            private readonly System.Windows.Forms.Timer m_timer = new System.Windows.Forms.Timer { Interval = 50 };
            /// <summary>
            /// The 20 s count from when the answerer is created, not from when a dialog appears.
            /// </summary>
            private readonly DateTime m_deadline = DateTime.UtcNow.AddSeconds(20);
            private Exception m_error;

            public Answerer(Func<T, bool> ready, Action<T> answer)
            {
                m_timer.Tick += (sender, e) =>
                {
                    // Hidden forms are skipped; when several are visible, the first one in
                    // OpenForms order is answered.
                    T form = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);

                    if (form == null) return;

                    try
                    {
                        // The answer runs again on every tick while ready holds and the form stays
                        // open, so the answer has to close the dialog.
                        if (ready(form))
                        {
                            answer(form);
                        }
                        else if (DateTime.UtcNow > m_deadline)
                        {
                            // Setting DialogResult on a modal form closes it, which ends the
                            // ShowDialog call the test is blocked in.
                            form.DialogResult = DialogResult.Cancel;
                        }
                    }
                    catch (Exception exception)
                    {
                        // Only the first error is kept, and the dialog is aborted so the blocked
                        // caller returns.
                        m_error = m_error ?? exception;
                        form.DialogResult = DialogResult.Abort;
                    }
                };

                m_timer.Start();
            }

            public void Dispose()
            {
                // The timer stops before the error is thrown, so no later dialog is answered.
                m_timer.Dispose();

                if (m_error != null)
                {
                    throw new InvalidOperationException("The answer to the dialog failed.", m_error);
                }
            }
        }
    }
}
