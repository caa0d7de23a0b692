// Stand-in for the phone's contact picker (Microsoft.WindowsMobile.Forms.ChooseContactDialog): a
// plain dialog; the phone's contacts are not here.
using System.Windows.Forms;

namespace Microsoft.WindowsMobile.Forms
{
    public class ChooseContactDialog : Form
    {
        public ChooseContactDialog()
        {
            Text = "Choose Contact";
        }
    }
}
