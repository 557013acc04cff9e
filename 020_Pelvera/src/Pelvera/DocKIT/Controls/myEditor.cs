using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Pelvera.DocKIT.Controls
{
    /// <summary>
    /// Property grid editor of a function setting's "Property or Value": edits the free text or field
    /// name in a text box shown as a modal dialog.
    /// </summary>
    public class myEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService service = provider == null ? null : (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (service == null)
            {
                return value;
            }
            using (Form dialog = new Form())
            using (TextBox editor = new TextBox { Multiline = true })
            {
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                dialog.Text = context?.PropertyDescriptor?.DisplayName ?? string.Empty;
                dialog.AcceptButton = ok;
                editor.Dock = DockStyle.Fill;
                editor.Text = value as string ?? string.Empty;
                dialog.Controls.Add(editor);
                dialog.Controls.Add(ok);
                if (service.ShowDialog(dialog) == DialogResult.OK)
                {
                    return editor.Text;
                }
            }
            return value;
        }
    }
}
