using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;

namespace App.Grid
{
	public class BasicListView : System.Windows.Forms.UserControl, IPageFrame, IPageView
	{
		private string pageViewName;
		private string description;
		private bool isLoaded;
		
		IContainer components = null;
		public System.Windows.Forms.DataGridView ItemsGrid;
		private System.Windows.Forms.Label bannerLabel;
		private System.Windows.Forms.Label footerLabel;
		private App.Events.EditableGridView secondaryGrid;
		public BasicListView()
		{
			this.InitializeComponent();
			this.pageViewName = string.Empty;
			this.description = string.Empty;
			this.isLoaded = false;
		}
		
		public BasicListView(string name)
		{
			this.InitializeComponent();
			this.pageViewName = name;
			this.description = string.Empty;
			this.isLoaded = false;
		}
		
		string IPageFrame.BannerText
		{
			get
			{
				return this.bannerLabel.Text;
			}
			set
			{
				this.bannerLabel.Text = value;
			}
		}
		
		string IPageView.PageViewName
		{
			get
			{
				return this.pageViewName;
			}
		}
		
		string IPageView.Description
		{
			get
			{
				return this.description;
			}
			set
			{
				this.description = value;
			}
		}
		
		bool IPageView.IsLoaded
		{
			get
			{
				return this.isLoaded;
			}
			set
			{
				this.isLoaded = value;
			}
		}
		
		public object Grid
		{
			get
			{
				return this.ItemsGrid;
			}
		}
		
		public object SecondaryGrid
		{
			get
			{
				return this.secondaryGrid;
			}
			set
			{
				this.secondaryGrid = (App.Events.EditableGridView) value;
			}
		}
		
		public object ViewReference
		{
			get
			{
				return this;
			}
		}
		
		string IPageFrame.FooterText
		{
			get
			{
				return this.footerLabel.Text;
			}
			set
			{
				this.footerLabel.Visible = true;
				this.footerLabel.Text = value;
			}
		}
		
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		
		private void InitializeComponent()
		{
			DataGridViewCellStyle alternatingRowStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle columnHeaderStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle defaultCellStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle rowHeaderStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle rowStyle = new DataGridViewCellStyle();
			this.ItemsGrid = new System.Windows.Forms.DataGridView();
			this.bannerLabel = new System.Windows.Forms.Label();
			this.footerLabel = new System.Windows.Forms.Label();
			this.secondaryGrid = new App.Events.EditableGridView();
			((ISupportInitialize) this.ItemsGrid).BeginInit();
			((ISupportInitialize) this.secondaryGrid).BeginInit();
			this.SuspendLayout();
			this.ItemsGrid.AllowUserToAddRows = false;
			this.ItemsGrid.AllowUserToDeleteRows = false;
			alternatingRowStyle.BackColor = Color.WhiteSmoke;
			this.ItemsGrid.AlternatingRowsDefaultCellStyle = alternatingRowStyle;
			this.ItemsGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
			columnHeaderStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			columnHeaderStyle.BackColor = SystemColors.Control;
			columnHeaderStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			columnHeaderStyle.ForeColor = SystemColors.ControlText;
			columnHeaderStyle.SelectionBackColor = SystemColors.MenuBar;
			columnHeaderStyle.SelectionForeColor = SystemColors.ControlText;
			columnHeaderStyle.WrapMode = DataGridViewTriState.True;
			this.ItemsGrid.ColumnHeadersDefaultCellStyle = columnHeaderStyle;
			this.ItemsGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			defaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			defaultCellStyle.BackColor = SystemColors.Window;
			defaultCellStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			defaultCellStyle.ForeColor = SystemColors.ControlText;
			defaultCellStyle.Padding = new Padding(3, 2, 3, 2);
			defaultCellStyle.SelectionBackColor = SystemColors.MenuBar;
			defaultCellStyle.SelectionForeColor = SystemColors.ControlText;
			defaultCellStyle.WrapMode = DataGridViewTriState.True;
			this.ItemsGrid.DefaultCellStyle = defaultCellStyle;
			this.ItemsGrid.Dock = DockStyle.Fill;
			this.ItemsGrid.GridColor = SystemColors.Control;
			this.ItemsGrid.Location = new Point(3, 42);
			this.ItemsGrid.MultiSelect = false;
			this.ItemsGrid.Name = App.Core.StringTable.м();
			this.ItemsGrid.ReadOnly = true;
			rowHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
			rowHeaderStyle.BackColor = SystemColors.Control;
			rowHeaderStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			rowHeaderStyle.ForeColor = SystemColors.WindowText;
			rowHeaderStyle.SelectionBackColor = SystemColors.Highlight;
			rowHeaderStyle.SelectionForeColor = SystemColors.HighlightText;
			rowHeaderStyle.WrapMode = DataGridViewTriState.True;
			this.ItemsGrid.RowHeadersDefaultCellStyle = rowHeaderStyle;
			this.ItemsGrid.RowHeadersVisible = false;
			this.ItemsGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders;
			rowStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			rowStyle.WrapMode = DataGridViewTriState.True;
			this.ItemsGrid.RowsDefaultCellStyle = rowStyle;
			this.ItemsGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.ItemsGrid.Size = new Size(453, 169);
			this.ItemsGrid.StandardTab = true;
			this.ItemsGrid.TabIndex = 1;
			this.bannerLabel.Dock = DockStyle.Top;
			this.bannerLabel.Location = new Point(3, 5);
			this.bannerLabel.Name = App.Core.StringTable.т();
			this.bannerLabel.Size = new Size(453, 37);
			this.bannerLabel.TabIndex = 2;
			this.bannerLabel.Text = App.Core.StringTable.ќ();
			this.footerLabel.Dock = DockStyle.Bottom;
			this.footerLabel.Location = new Point(3, 211);
			this.footerLabel.Name = App.Core.StringTable.ў();
			this.footerLabel.Size = new Size(453, 17);
			this.footerLabel.TabIndex = 3;
			this.footerLabel.Text = App.Core.StringTable.џ();
			this.footerLabel.TextAlign = ContentAlignment.MiddleLeft;
			this.footerLabel.Visible = false;
			this.secondaryGrid.AllowUserToAddRows = false;
			this.secondaryGrid.AllowUserToDeleteRows = false;
			this.secondaryGrid.Dock = DockStyle.Fill;
			this.secondaryGrid.EditMode = DataGridViewEditMode.EditProgrammatically;
			this.secondaryGrid.nb = null;
			this.secondaryGrid.Location = new Point(3, 42);
			this.secondaryGrid.Name = App.Core.StringTable.н();
			this.secondaryGrid.Size = new Size(453, 169);
			this.secondaryGrid.TabIndex = 5;
			this.secondaryGrid.Visible = false;
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.secondaryGrid);
			this.Controls.Add(this.ItemsGrid);
			this.Controls.Add(this.footerLabel);
			this.Controls.Add(this.bannerLabel);
			this.Name = App.Core.StringTable.Ґ();
			this.Padding = new Padding(3, 5, 3, 3);
			this.Size = new Size(459, 231);
			((ISupportInitialize) this.ItemsGrid).EndInit();
			((ISupportInitialize) this.secondaryGrid).EndInit();
			this.ResumeLayout(false);
		}
	}
}
