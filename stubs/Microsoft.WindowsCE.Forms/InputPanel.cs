// Stand-in for the phone's soft keyboard (Microsoft.WindowsCE.Forms.InputPanel), a device that is
// not here: it keeps whether it was asked to show.
using System.ComponentModel;

namespace Microsoft.WindowsCE.Forms
{
    public class InputPanel : Component
    {
        private bool m_bEnabled;

        public InputPanel()
        {
        }

        public InputPanel(IContainer container)
        {
            container.Add(this);
        }

        /// <summary>
        /// True while the soft keyboard is shown.
        /// </summary>
        public bool Enabled
        {
            get { return m_bEnabled; }
            set { m_bEnabled = value; }
        }
    }
}
