/*
 * A composite control that pairs a left-docked auto-complete combo box with a small tool strip of
 * add and remove buttons, plus a text box. The buttons do no work themselves; they forward each
 * click to the host object given through PanelController, which must be set before either button
 * is clicked. LoadItems fills the combo box and marks entries whose text starts with "--" as
 * non-selectable headings. Those headings are drawn bold, and any selection that lands on one is
 * cleared. The control's Text reads and writes the combo box text rather than its own.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections.Generic;
using Pelvera.DocKIT.Properties;

namespace ActivityViews
{
    public class ScrollingPanel : System.Windows.Forms.UserControl
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton addButton;
        private System.Windows.Forms.ToolStripSeparator separator;
        private System.Windows.Forms.ToolStripButton removeButton;
        private System.Windows.Forms.ComboBox itemsComboBox;
        private System.Windows.Forms.TextBox textBox;
        /// <summary>
        /// Receives add and remove requests; stays null until PanelController is set, and can only
        /// be assigned from outside, never read.
        /// </summary>
        private DocumentTools.IPanelControlHost controlHost;
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            this.panel = new System.Windows.Forms.Panel();
            this.textBox = new System.Windows.Forms.TextBox();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.addButton = new System.Windows.Forms.ToolStripButton();
            this.separator = new System.Windows.Forms.ToolStripSeparator();
            this.removeButton = new System.Windows.Forms.ToolStripButton();
            this.itemsComboBox = new System.Windows.Forms.ComboBox();
            this.panel.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.SuspendLayout();

            this.panel.Controls.Add(this.textBox);
            this.panel.Controls.Add(this.toolStrip);
            this.panel.Controls.Add(this.itemsComboBox);
            this.panel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel.Location = new System.Drawing.Point(0, 0);
            this.panel.Name = "panel2";
            this.panel.Size = new System.Drawing.Size(253, 23);
            this.panel.TabIndex = 0;

            this.textBox.Location = new System.Drawing.Point(160, 11);
            this.textBox.Name = "textBox1";
            this.textBox.Size = new System.Drawing.Size(49, 21);
            this.textBox.TabIndex = 2;
            this.textBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.TextBox_KeyUp);

            this.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] { this.addButton, this.separator, this.removeButton });
            this.toolStrip.Location = new System.Drawing.Point(193, 0);
            this.toolStrip.Name = "ToolStrip";
            this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStrip.Size = new System.Drawing.Size(60, 25);
            this.toolStrip.TabIndex = 1;
            this.toolStrip.Text = "toolStrip3";

            this.addButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.addButton.Image = global::Pelvera.DocKIT.Properties.Resources.AddRow;
            this.addButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.addButton.Name = "AddButton";
            this.addButton.Size = new System.Drawing.Size(23, 22);
            this.addButton.Click += new System.EventHandler(this.AddButton_Click);

            this.separator.Name = "Separator";
            this.separator.Size = new System.Drawing.Size(6, 25);

            this.removeButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.removeButton.Image = global::Pelvera.DocKIT.Properties.Resources.RemoveRow;
            this.removeButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.removeButton.Name = "RemoveButton";
            this.removeButton.Size = new System.Drawing.Size(23, 22);
            this.removeButton.Click += new System.EventHandler(this.RemoveButton_Click);

            this.itemsComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.itemsComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.itemsComboBox.Dock = System.Windows.Forms.DockStyle.Left;
            this.itemsComboBox.FormattingEnabled = true;
            this.itemsComboBox.Location = new System.Drawing.Point(0, 0);
            this.itemsComboBox.Name = "cboItems";
            this.itemsComboBox.Size = new System.Drawing.Size(193, 21);
            this.itemsComboBox.TabIndex = 0;

            this.Controls.Add(this.panel);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.Name = "ScrollingPanel";
            this.Size = new System.Drawing.Size(253, 23);

            this.panel.ResumeLayout(false);
            this.panel.PerformLayout();
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.ResumeLayout(false);
        }
        public ScrollingPanel()
        {
            this.InitializeComponent();
        }

        public DocumentTools.IPanelControlHost PanelController
        {
            set
            {
                this.controlHost = value;
            }
        }
        public bool RemoveButtonVisible
        {
            set
            {
                this.removeButton.Visible = value;
            }
        }

        public bool SeparatorVisible
        {
            set
            {
                this.separator.Visible = value;
            }
        }

        public bool AddButtonVisible
        {
            set
            {
                this.addButton.Visible = value;
            }
        }

        /// <summary>
        /// Redirects the control's Text to the combo box's editable text, so callers see the typed
        /// or chosen entry.
        /// </summary>
        public override string Text
        {
            get
            {
                return this.itemsComboBox.Text;
            }
            set 
            {
                this.itemsComboBox.Text = value;
            }
        }

        /// <summary>
        /// Items are appended to whatever the combo box already holds, and Value numbering restarts
        /// at 0 on each call.
        /// </summary>
        public void LoadItems(System.Collections.Generic.List<string> items)
        {
            this.itemsComboBox.ValueMember = "Value";
            this.itemsComboBox.DisplayMember = "Text";
            int index = 0;
            foreach (string item in items)
            {
                // Value is the item's position in the list passed in: for ["--Fruit", "Apple"],
                // "--Fruit" gets Value 0 and Selectable false, and "Apple" gets Value 1 and
                // Selectable true.
                this.itemsComboBox.Items.Add(new ScrollingPanel.ComboItem
                {
                    Selectable = !item.StartsWith("--"),
                    Text = item,
                    Value = index
                });
                index++;
            }
            // Owner drawing lets heading rows use a bold font, while the fixed mode keeps every
            // row the same height.
            this.itemsComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.itemsComboBox.DrawItem += new System.Windows.Forms.DrawItemEventHandler((object cmb, System.Windows.Forms.DrawItemEventArgs args) =>
            {
                args.DrawBackground();
                ScrollingPanel.ComboItem item = (ScrollingPanel.ComboItem)this.itemsComboBox.Items[args.Index];
                using (System.Drawing.SolidBrush brush = new System.Drawing.SolidBrush(args.ForeColor))
                {
                    // This is the same "--" prefix test that sets Selectable, so the bold rows are
                    // exactly the ones that cannot be selected.
                    if (item.Text.StartsWith("--"))
                    {
                        args.Graphics.DrawString(item.Text, new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 0), brush, args.Bounds);
                    }
                    else
                    {
                        args.Graphics.DrawString(item.Text, new System.Drawing.Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0), brush, args.Bounds);
                    }
                }
                using (Pen pen = new Pen(System.Drawing.Color.Black))
                {
                    // Draws a black vertical line along the item's right edge, from the top of the
                    // drawing surface down to the item's bottom.
                    args.Graphics.DrawLine(pen, args.Bounds.Right, 0, args.Bounds.Right, args.Bounds.Bottom);
                }
            });
            this.itemsComboBox.SelectedIndexChanged += new System.EventHandler((object cbSender, System.EventArgs cbe) =>
            {
                System.Windows.Forms.ComboBox comboBox = cbSender as System.Windows.Forms.ComboBox;
                // Checking for null matters because setting SelectedIndex to -1 below raises this
                // event again with no selected item, and that second call must fall through
                // without resetting again.
                if (comboBox.SelectedItem != null && (comboBox.SelectedItem is ScrollingPanel.ComboItem) && !((ScrollingPanel.ComboItem)comboBox.SelectedItem).Selectable)
                {
                    // Picking a heading row therefore leaves nothing selected.
                    comboBox.SelectedIndex = -1;
                }
            });
        }
        private void AddButton_Click(object sender, System.EventArgs e)
        {
            // Throws a null reference error if PanelController was never assigned.
            this.controlHost.AddControltoPanel();
        }
        private void RemoveButton_Click(object sender, System.EventArgs e)
        {
            this.controlHost.RemoveControltoPanel();
        }
        private void TextBox_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
        }

        /// <summary>
        /// Holds one combo entry; DisplayMember and ValueMember in LoadItems name its Text and
        /// Value properties.
        /// </summary>
        private class ComboItem
        {
            public int Value
            {
                get;
                set;
            }
            public string Text
            {
                get;
                set;
            }
            public bool Selectable
            {
                get;
                set;
            }
        }
    }
}
