/*
 * Shows a borderless wait form whose load handler paints a SteelBlue-to-black top-to-bottom
 * gradient through DrawFormBackGround.
 */
using System;
using System.Windows.Forms;

namespace WebESecureBar
{
    public partial class frm_wait : Form
    {
        public frm_wait()
        {
            InitializeComponent();
        }

        private void frm_wait_Load(object sender, EventArgs e)
        {
            WebESecureLink.DrawFormBackGround(this, System.Drawing.Color.SteelBlue, System.Drawing.Color.Black, 90);
        }
    }
}
