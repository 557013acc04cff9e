// Stand-in for WindowsFormsIntegration's ElementHost (WPF hosting in Windows Forms), which Mono lacks.
// It is a plain panel; Child holds the hosted control and, when that is a Windows Forms control, shows it.
namespace System.Windows.Forms.Integration
{
    public class ElementHost : Control
    {
        private object child;

        public object Child
        {
            get { return child; }
            set
            {
                if (child is Control old) Controls.Remove(old);
                child = value;
                if (value is Control c) { c.Dock = DockStyle.Fill; Controls.Add(c); }
            }
        }
    }
}
