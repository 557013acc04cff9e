/*
 * Shows a drop-down list in which entries starting with "--" act as bold group headings that
 * cannot stay selected. LoadItems wraps each string in a private item object that holds its
 * load-time position and a selectable flag. It then switches the control to owner drawing and
 * attaches a paint handler and a selection handler, both of which read those item objects.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;

namespace Pelvera.DocKIT.Controls
{
    public partial class GroupingCombobox : ComboBox
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Reads and writes the Text of the current selection, which is expected to be an item that
        /// LoadItems created.
        /// </summary>
        public string SelectedItemText
        {
            get
            {
                return (SelectedItem as ComboBoxItem).Text;
            }
            set
            {
                (SelectedItem as ComboBoxItem).Text = value;
            }
        }

        /// <summary>
        /// Value holds the item's position in the list passed to LoadItems. Selectable is false for
        /// headings.
        /// </summary>
        private class ComboBoxItem
        {
            public int Value { get; set; }
            public string Text { get; set; }
            public Boolean Selectable { get; set; }
        }

        public GroupingCombobox()
        {
            InitializeComponent();
        }

        public GroupingCombobox(System.ComponentModel.IContainer container)
        {
            container.Add(this);
            InitializeComponent();
        }

        /// <summary>
        /// Appends the given strings as items. For example, ["--Fruit", "Apple"] gives a heading
        /// with Value 0 and a selectable entry with Value 1.
        /// </summary>
        public void LoadItems(List<string> items)
        {
            // These names match the ComboBoxItem properties, so the control lists each item by
            // Text.
            this.ValueMember = "Value";
            this.DisplayMember = "Text";

            int counter = 0;
            foreach (string str in items)
            {
                this.Items.Add(new ComboBoxItem { Selectable = !str.StartsWith("--"), Text = str, Value = counter });
                counter++;
            }

            // With owner drawing on, the DrawItem handler below paints every entry itself.
            this.DrawMode = DrawMode.OwnerDrawFixed;
            this.DrawItem += new DrawItemEventHandler((cmb, args) =>
            {
                args.DrawBackground();

                // Index can be -1, for example when the edit area is painted with nothing
                // selected. Only the background is drawn then.
                if (args.Index < 0 || args.Index >= Items.Count)
                    return;

                ComboBoxItem item = Items[args.Index] as ComboBoxItem;

                using (var textBrush = new SolidBrush(args.ForeColor))
                {
                    if (item.Text.StartsWith("--")) 
                        args.Graphics.DrawString(item.Text, new Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0), textBrush, args.Bounds);
                    else
                        args.Graphics.DrawString(item.Text, new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0), textBrush, args.Bounds);
                }

                using (var p = new Pen(Color.Black))
                {
                    args.Graphics.DrawLine(p, args.Bounds.Right, 0, args.Bounds.Right, args.Bounds.Bottom);
                }
            });

            this.SelectedIndexChanged += new EventHandler((cbSender, cbe) =>
            {
                ComboBox myCombo = cbSender as ComboBox;
                // A heading that gets picked hands the selection to the entry below it.
                if (myCombo.SelectedItem != null && myCombo.SelectedItem is ComboBoxItem && !(myCombo.SelectedItem as ComboBoxItem).Selectable)
                {
                    // Value is the item's position at load time, so Value + 1 is the entry right
                    // after the heading. This holds only while Items has not changed since
                    // LoadItems. If the heading is the last entry, the selection is cleared instead.
                    int nextIndex = (myCombo.SelectedItem as ComboBoxItem).Value + 1;
                    myCombo.SelectedIndex = nextIndex < myCombo.Items.Count ? nextIndex : -1;
                }
            });
        }

        /// <summary>
        /// Releases the container that InitializeComponent creates.
        /// </summary>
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
            this.components = new System.ComponentModel.Container();
        }
    }
}
