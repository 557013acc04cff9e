/*
 * Freezes painting of a RichTextBox while its colouring is reset, and restores the caret
 * afterwards. SuspendRedraw and ResumeRedraw must be called as a pair and share one static saved
 * position, so overlapping use on two boxes overwrites it.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace ActivityViews
{
    public class RichTextRedrawHelper
    {
        private static int savedSelectionStart;
        [DllImport("user32.dll", EntryPoint = "LockWindowUpdate")]
        public static extern bool LockWindowUpdate(IntPtr hWnd);

        public static void SuspendRedraw(RichTextBox richTextBox)
        {
            LockWindowUpdate(richTextBox.Handle);
            savedSelectionStart = richTextBox.SelectionStart;
            // Selecting all and applying ForeColor resets every character to the box's default
            // colour.
            richTextBox.SelectAll();
            richTextBox.SelectionColor = richTextBox.ForeColor;
        }

        public static void ResumeRedraw(RichTextBox richTextBox)
        {
            LockWindowUpdate(IntPtr.Zero);
            richTextBox.SelectionStart = savedSelectionStart;
            richTextBox.SelectionLength = 0;
            richTextBox.SelectionColor = richTextBox.ForeColor;
        }
    }
}
