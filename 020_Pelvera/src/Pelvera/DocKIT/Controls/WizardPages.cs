/*
 * Tab control for wizard pages. Outside design mode it answers one window message itself with
 * result 1 and passes every other message to the base handler.
 */
using System;
using System.Windows.Forms;
using System.Data.OleDb;

namespace Pelvera.DocKIT.Controls
{
    /// <summary>
    /// To hide the tabstrip by default.
    /// </summary>
    public class WizardPages : TabControl
    {
        #region Protected Function Members
        protected override void WndProc(ref Message m)
        {
            // In the designer this message also goes to the base handler.
            if (m.Msg == 0x1328 && !this.DesignMode)
            {
                m.Result = (IntPtr)1;
            }
            else
            {
                base.WndProc(ref m);
            }
        }

        #endregion
    }
}
