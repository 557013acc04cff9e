using System;
using System.Windows.Forms;

namespace App.Views
{
    ///<summary>Tab control that suppresses the adjustment of its display area at run time.</summary>
    public class QuietTabControl : TabControl
    {
        private const int TCM_ADJUSTRECT = 0x1328;

        protected override void WndProc(ref Message m)
        {
            // Outside the designer, the adjust-rectangle message is answered without reaching the
            // base control.
            if (m.Msg == TCM_ADJUSTRECT && !this.DesignMode)
            {
                // A nonzero result marks the message handled.
                m.Result = (IntPtr)1;
                return;
            }
            base.WndProc(ref m);
        }
    }
}
