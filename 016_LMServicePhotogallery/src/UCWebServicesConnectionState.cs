using System;
using System.Resources;
using System.Windows.Forms;
using LanneTec;

namespace LMServicePhotogallery
{
    /// <summary>
    /// Shows whether the user is signed in to the web services (and as whom), with a button that
    /// signs in (LanneTec's sign-in dialog) or out. RefreshData may be called from any thread.
    /// </summary>
    public class UCWebServicesConnectionState : UserControl
    {
        private WebServicesManager m_manager;
        private readonly ResourceManager m_ResMan = new ResourceManager("LMServicePhotogallery.strings", typeof(UCWebServicesConnectionState).Assembly);
        private readonly Label lblState = new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleLeft, AutoEllipsis = true };
        private readonly Button btnSign = new Button { Dock = DockStyle.Right, Width = 90, UseVisualStyleBackColor = true };
        private bool m_connected;

        public UCWebServicesConnectionState()
        {
            Controls.Add(lblState);
            Controls.Add(btnSign);
            btnSign.Click += btnSign_Click;
        }

        public void Init(WebServicesManager manager)
        {
            m_manager = manager;
            // The tab signs in before it asks for its lists, so the state follows the manager's
            // whenever the program is idle.
            Application.Idle += Application_Idle;
            RefreshData();
        }

        public void RefreshData()
        {
            if (InvokeRequired)
            {
                BeginInvoke(new Action(RefreshData));
                return;
            }
            if (m_manager == null) return;
            m_connected = m_manager.IsConnected();
            lblState.Text = m_connected ? string.Format(m_ResMan.GetString("RES_SIGNED_IN"), m_manager.getEmail()) : m_ResMan.GetString("RES_SIGNED_OUT");
            btnSign.Text = m_ResMan.GetString(m_connected ? "RES_SIGN_OUT" : "RES_SIGN_IN");
        }

        private void Application_Idle(object sender, EventArgs e)
        {
            if (m_manager != null && m_manager.IsConnected() != m_connected) RefreshData();
        }

        private void btnSign_Click(object sender, EventArgs e)
        {
            if (m_manager.IsConnected())
                m_manager.RemoveAccessToken();
            else
                m_manager.CheckAccessToken();
            RefreshData();
        }

        protected override void Dispose(bool disposing)
        {
            Application.Idle -= Application_Idle;
            base.Dispose(disposing);
        }
    }
}
