/*
 * A small progress window whose only logic is a cancelled flag. The flag starts false when the
 * form is built and becomes true when the Cancel button's click handler runs.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace MelsaRia.X9Lib
{
    internal partial class FormProgress : Form
    {
        /// <summary>
        /// Nothing in this class sets it back to false once it has been set, so one cancel lasts
        /// for the life of the form.
        /// </summary>
        public bool cancelled
        {
            get;
            set;
        }
        public FormProgress()
        {
            InitializeComponent();
            cancelled = false;
            return;
        }
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            cancelled = true;
            return;
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {

        }

        private void buttonCancel_Click_1(object sender, EventArgs e)
        {
            cancelled = true;
            return;
        }
    }
}
