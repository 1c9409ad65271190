using NormeTra.UaBase;
using NormeTra.UaClient;
using System.Collections.Generic;
using System.Windows.Forms;

namespace NormeTra.UaClient.Controls
{
    /// <summary>
    /// Manages all session controls.
    /// </summary>
    /// <remarks>
    /// It provides features to propagate a new session when the current is changed.
    /// It also removes form on closing when removing them beforehand was forgotten.
    /// </remarks>
    public class ControlManager
    {
        Session m_session;
        List<ISessionControl> m_forms;

        /// <summary>
        /// Called when the application changes to a new session.
        /// </summary>
        /// <remarks>
        /// This methods root the new session with all session controls
        /// that were previously registered with the manager.
        /// </remarks>
        /// <param name="session">New session.</param>
        public void ChangeSession(Session session)
        {
            m_session = session;
            // m_forms stays null until the first registration.
            if (m_forms != null)
            {
                foreach (ISessionControl form in m_forms)
                {
                    // Nothing called from here may register or close a control, because changing
                    // m_forms during the foreach throws InvalidOperationException.
                    form.ChangeSession(m_session);
                }
            }
        }

        /// <summary>
        /// Registers a session control.
        /// </summary>
        /// <remarks>
        /// The form provided here will receive updated session notifications when the application has changed the session.
        /// It removes the form automatically when the form has been closed.
        /// </remarks>
        /// <param name="form"><see cref="ISessionControl"/> object to be managed.</param>
        public void RegisterControl(ISessionControl form)
        {
            if (m_forms == null)
            {
                m_forms = new List<ISessionControl>();
            }

            foreach (var item in m_forms)
            {
                // Matching by reference means a control is listed at most once, so it is notified
                // once and its FormClosing handler is attached once.
                if (form == item)
                {
                    // already registered
                    return;
                }
            }

            // A new control receives the current session before it is listed. This session is null
            // until ChangeSession has been called.
            form.ChangeSession(m_session);
            m_forms.Add(form);

            if (form is Form formWin)
            {
                // Only Form instances drop out of the list automatically. Other controls stay
                // listed.
                formWin.FormClosing += ISessionForm_FormClosing;
            }
        }

        private void ISessionForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (m_forms != null)
            {
                for (int i = 0; i < m_forms.Count; i++)
                {
                    if (m_forms[i] == sender)
                    {
                        m_forms.RemoveAt(i);
                        // Returning right after RemoveAt is enough because the list holds no
                        // duplicates.
                        return;
                    }
                }
            }
        }
    }
}
