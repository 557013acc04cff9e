using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ActivityViews {
  /// <summary>
  /// Combo box that draws entries starting with "--" in bold as headings and moves the selection
  /// off them when one is picked.
  /// </summary>
  public class StyledComboBox : System.Windows.Forms.ComboBox {
    private System.ComponentModel.IContainer components;
    private static EventHandler defaultHandler;

    protected override void Dispose(bool disposing) {
      if (disposing && (null != components)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent() {
      components = new System.ComponentModel.Container();
    }

    #region Properties

    /// <summary>
    /// Hides the base SelectedText and reads or writes the selected item's Text; with nothing
    /// selected SelectedItem is null and the cast result cannot be dereferenced.
    /// </summary>
    public new string SelectedText {
      get { return ((ComboItem)SelectedItem).Text; }
      set { ((ComboItem)SelectedItem).Text = value; }
    }

    #endregion

    #region Constructors

    public StyledComboBox() {
      InitializeComponent();
    }

    public StyledComboBox(System.ComponentModel.IContainer container) {
      container.Add(this);
      InitializeComponent();
    }

    #endregion

    public void LoadItems(List<string> items) {
      this.ValueMember = "Value";
      this.DisplayMember = "Text";

      int index = 0;
      foreach (string text in items) {
        // Value is the item's position in the list, which the selection handler uses to step to
        // the next row.
        Items.Add(new ComboItem() { Selectable = !text.StartsWith("--"), Text = text, Value = index });
        ++index;
      }

      // Owner drawing is switched on only here, so items added without LoadItems still draw with
      // the default renderer.
      DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
      // Each call to LoadItems attaches another DrawItem and SelectedIndexChanged handler, so
      // calling it twice draws and redirects twice.
      DrawItem += (cmb, args) => {
        args.DrawBackground();
        // Casts every item to ComboItem; items added by other means would fail the cast here.
        ComboItem item = (ComboItem)Items[args.Index];
        using (SolidBrush brush = new SolidBrush(args.ForeColor)) {
          if (item.Text.StartsWith("--")) {
            args.Graphics.DrawString(item.Text, new Font("Tahoma", 8.25f, FontStyle.Bold, GraphicsUnit.Point, 0), brush, args.Bounds);
          } else {
            args.Graphics.DrawString(item.Text, new Font("Tahoma", 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0), brush, args.Bounds);
          }
        }
        using (Pen pen = new Pen(Color.Black)) {
          // Draws a vertical line at the right edge of each item's bounds.
          args.Graphics.DrawLine(pen, args.Bounds.Right, 0, args.Bounds.Right, args.Bounds.Bottom);
        }
      };

      SelectedIndexChanged += (cbSender, cbe) => {
        ComboBox combo = cbSender as ComboBox;

        if (combo.SelectedItem != null && combo.SelectedItem is ComboItem && !((ComboItem)combo.SelectedItem).Selectable) {
          // Picking a heading jumps to the row below it, which raises this handler again, so
          // consecutive headings keep stepping down; a heading in the last row clears the selection.
          int next = ((ComboItem)combo.SelectedItem).Value + 1;
          combo.SelectedIndex = next < combo.Items.Count ? next : -1;
        }
      };
    }

    private class ComboItem {
      public int Value { get; set; }
      public string Text { get; set; }
      public bool Selectable { get; set; }
    }
  }
}
