/*
 * A fixed dialog whose label and progress bar are public fields.
 */
using System.Windows.Forms;

namespace KisDA
{
    public partial class frmProgress : Form
    {
        public frmProgress()
        {
            InitializeComponent();
        }
    }
}
