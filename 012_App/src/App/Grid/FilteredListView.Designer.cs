using System.Windows.Forms;
using App.Events;
using System.ComponentModel;
using System.Drawing;

namespace App.Grid
{
	public class FilteredListView : UserControl, IViewControls, IPageFrame, IPageView
	{
		private string pageViewName;
		private string description;
		private bool isLoaded;
		IContainer components = null;
		private Panel headerPanel;
		public DataGridView ItemsGrid;
		private Label bannerLabel;
		private Panel toolbarPanel;
		private ToolStrip statusToolStrip;
		private ToolStripLabel statusFilterLabel;
		private ToolStripButton errorButton;
		private ToolStripButton warningButton;
		private ToolStripButton ignoredButton;
		private ToolStripButton successButton;
		private ToolStripLabel groupByLabel;
		private ToolStripComboBox filterComboBox;
		private CheckBox optionCheckBox;
		private WebBrowser resolutionTipBrowser;
		private ToolStripButton showResolutionTipButton;
		private EditableGridView secondaryGrid;
		private ImageList imageList;
		public FilteredListView()
		{
			this.InitializeComponent();
			this.pageViewName = string.Empty;
			this.description = string.Empty;
			this.isLoaded = false;
			this.filterComboBox.SelectedIndex = 1;
		}
		
		public FilteredListView(string name)
		{
			this.InitializeComponent();
			this.pageViewName = name;
			this.description = string.Empty;
			this.isLoaded = false;
		}
		
		object IViewControls.FilterControl
		{
			get
			{
				return this.filterComboBox;
			}
		}
		
		object IViewControls.ErrorControl
		{
			get
			{
				return this.errorButton;
			}
		}
		
		object IViewControls.IgnoredControl
		{
			get
			{
				return this.ignoredButton;
			}
		}
		
		object IViewControls.WarningControl
		{
			get
			{
				return this.warningButton;
			}
		}
		
		object IViewControls.SuccessControl
		{
			get
			{
				return this.successButton;
			}
		}
		
		object IViewControls.StatusControl
		{
			get
			{
				return this.statusToolStrip;
			}
		}
		
		object IViewControls.GroupByControl
		{
			get
			{
				return this.groupByLabel;
			}
		}
		
		object IViewControls.ResolutionTipBrowserControl
		{
			get
			{
				return this.resolutionTipBrowser;
			}
		}
		
		object IViewControls.ShowResolutionTipControl
		{
			get
			{
				return this.showResolutionTipButton;
			}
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
				this.secondaryGrid = (EditableGridView) value;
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
				return "";
			}
			set
			{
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
			this.components = new Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FilteredListView));
			DataGridViewCellStyle alternatingRowStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle columnHeaderStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle defaultCellStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle rowHeaderStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle rowStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle secondaryAlternatingRowStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle secondaryDefaultCellStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle secondaryRowHeaderStyle = new DataGridViewCellStyle();
			DataGridViewCellStyle secondaryRowStyle = new DataGridViewCellStyle();
			this.headerPanel = new Panel();
			this.optionCheckBox = new CheckBox();
			this.bannerLabel = new Label();
			this.toolbarPanel = new Panel();
			this.statusToolStrip = new ToolStrip();
			this.statusFilterLabel = new ToolStripLabel();
			this.errorButton = new ToolStripButton();
			this.warningButton = new ToolStripButton();
			this.ignoredButton = new ToolStripButton();
			this.successButton = new ToolStripButton();
			this.filterComboBox = new ToolStripComboBox();
			this.groupByLabel = new ToolStripLabel();
			this.showResolutionTipButton = new ToolStripButton();
			this.ItemsGrid = new DataGridView();
			this.resolutionTipBrowser = new WebBrowser();
			this.secondaryGrid = new EditableGridView();
			this.imageList = new ImageList(this.components);
			this.headerPanel.SuspendLayout();
			this.toolbarPanel.SuspendLayout();
			this.statusToolStrip.SuspendLayout();
			((ISupportInitialize) this.ItemsGrid).BeginInit();
			((ISupportInitialize) this.secondaryGrid).BeginInit();
			this.SuspendLayout();
			this.headerPanel.Controls.Add(this.optionCheckBox);
			this.headerPanel.Controls.Add(this.bannerLabel);
			this.headerPanel.Controls.Add(this.toolbarPanel);
			this.headerPanel.Dock = DockStyle.Top;
			this.headerPanel.Location = new Point(3, 3);
			this.headerPanel.Name = App.Core.StringTable.п();
			this.headerPanel.Padding = new Padding(0, 2, 0, 0);
			this.headerPanel.Size = new Size(591, 45);
			this.headerPanel.TabIndex = 0;
			this.optionCheckBox.Anchor = (AnchorStyles.Top | AnchorStyles.Right);
			this.optionCheckBox.AutoSize = true;
			this.optionCheckBox.Location = new Point(467, 1);
			this.optionCheckBox.Name = App.Core.StringTable.р();
			this.optionCheckBox.Size = new Size(124, 17);
			this.optionCheckBox.TabIndex = 4;
			this.optionCheckBox.Text = App.Core.StringTable.с();
			this.optionCheckBox.UseVisualStyleBackColor = true;
			this.optionCheckBox.Visible = false;
			this.bannerLabel.Anchor = (AnchorStyles.Top | (AnchorStyles.Left | AnchorStyles.Right));
			this.bannerLabel.Location = new Point(3, 2);
			this.bannerLabel.Name = App.Core.StringTable.т();
			this.bannerLabel.Size = new Size(585, 15);
			this.bannerLabel.TabIndex = 0;
			this.bannerLabel.Text = App.Core.StringTable.у();
			this.toolbarPanel.Anchor = (AnchorStyles.Top | (AnchorStyles.Left | AnchorStyles.Right));
			this.toolbarPanel.Controls.Add(this.statusToolStrip);
			this.toolbarPanel.Location = new Point(0, 17);
			this.toolbarPanel.Name = App.Core.StringTable.ф();
			this.toolbarPanel.Size = new Size(595, 25);
			this.toolbarPanel.TabIndex = 3;
			this.statusToolStrip.Dock = DockStyle.Fill;
			this.statusToolStrip.GripStyle = ToolStripGripStyle.Hidden;
			this.statusToolStrip.Items.AddRange(new ToolStripItem[] { this.statusFilterLabel, this.errorButton, this.warningButton, this.ignoredButton, this.successButton, this.filterComboBox, this.groupByLabel, this.showResolutionTipButton });
			this.statusToolStrip.Location = new Point(0, 0);
			this.statusToolStrip.Name = App.Core.StringTable.ч();
			this.statusToolStrip.RenderMode = ToolStripRenderMode.System;
			this.statusToolStrip.Size = new Size(595, 25);
			this.statusToolStrip.TabIndex = 3;
			this.statusToolStrip.Text = App.Core.StringTable.ц();
			this.statusFilterLabel.Name = App.Core.StringTable.ResourceText164();
			this.statusFilterLabel.Size = new Size(69, 22);
			this.statusFilterLabel.Text = App.Core.StringTable.ш();
			this.errorButton.Checked = true;
			this.errorButton.CheckOnClick = true;
			this.errorButton.CheckState = CheckState.Checked;
			this.errorButton.Image = Pelvera.SPListX.Properties.Resources.ErrorIcon;
			this.errorButton.ImageTransparentColor = Color.Magenta;
			this.errorButton.Margin = new Padding(0, 1, 2, 2);
			this.errorButton.Name = App.Core.StringTable.щ();
			this.errorButton.Size = new Size(56, 22);
			this.errorButton.Text = App.Core.StringTable.ъ();
			this.warningButton.Checked = true;
			this.warningButton.CheckOnClick = true;
			this.warningButton.CheckState = CheckState.Checked;
			this.warningButton.Image = Pelvera.SPListX.Properties.Resources.WarningIcon;
			this.warningButton.ImageTransparentColor = Color.Magenta;
			this.warningButton.Margin = new Padding(0, 1, 2, 2);
			this.warningButton.Name = App.Core.StringTable.ы();
			this.warningButton.Size = new Size(72, 22);
			this.warningButton.Text = App.Core.StringTable.ь();
			this.ignoredButton.Checked = true;
			this.ignoredButton.CheckOnClick = true;
			this.ignoredButton.CheckState = CheckState.Checked;
			this.ignoredButton.Image = Pelvera.SPListX.Properties.Resources.IgnoreIcon;
			this.ignoredButton.ImageTransparentColor = Color.Magenta;
			this.ignoredButton.Margin = new Padding(0, 1, 2, 2);
			this.ignoredButton.Name = App.Core.StringTable.э();
			this.ignoredButton.Size = new Size(65, 22);
			this.ignoredButton.Text = App.Core.StringTable.ю();
			this.successButton.Checked = true;
			this.successButton.CheckOnClick = true;
			this.successButton.CheckState = CheckState.Checked;
			this.successButton.Image = ((Image) (resources.GetObject(App.Core.StringTable.я())));
			this.successButton.ImageTransparentColor = Color.Magenta;
			this.successButton.Margin = new Padding(0, 1, 2, 2);
			this.successButton.Name = App.Core.StringTable.ё();
			this.successButton.Size = new Size(72, 22);
			this.successButton.Text = App.Core.StringTable.ђ();
			this.filterComboBox.Alignment = ToolStripItemAlignment.Right;
			this.filterComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
			this.filterComboBox.Items.AddRange(new object[] { App.Core.StringTable.ѓ(), App.Core.StringTable.є() });
			this.filterComboBox.Name = App.Core.StringTable.ѕ();
			this.filterComboBox.Size = new Size(121, 25);
			this.filterComboBox.Visible = false;
			this.groupByLabel.Alignment = ToolStripItemAlignment.Right;
			this.groupByLabel.Name = App.Core.StringTable.і();
			this.groupByLabel.Size = new Size(55, 22);
			this.groupByLabel.Text = App.Core.StringTable.ї();
			this.groupByLabel.Visible = false;
			this.showResolutionTipButton.Alignment = ToolStripItemAlignment.Right;
			this.showResolutionTipButton.CheckOnClick = true;
			this.showResolutionTipButton.Image = Pelvera.SPListX.Properties.Resources.Tip_Icon;
			this.showResolutionTipButton.ImageTransparentColor = Color.Magenta;
			this.showResolutionTipButton.Name = App.Core.StringTable.ј();
			this.showResolutionTipButton.Size = new Size(41, 22);
			this.showResolutionTipButton.Text = App.Core.StringTable.љ();
			this.ItemsGrid.AllowUserToAddRows = false;
			this.ItemsGrid.AllowUserToDeleteRows = false;
			alternatingRowStyle.BackColor = Color.WhiteSmoke;
			this.ItemsGrid.AlternatingRowsDefaultCellStyle = alternatingRowStyle;
			this.ItemsGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
			columnHeaderStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			columnHeaderStyle.BackColor = SystemColors.Control;
			columnHeaderStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			columnHeaderStyle.ForeColor = SystemColors.WindowText;
			columnHeaderStyle.SelectionBackColor = SystemColors.Highlight;
			columnHeaderStyle.SelectionForeColor = SystemColors.HighlightText;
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
			this.ItemsGrid.Location = new Point(3, 48);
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
			this.ItemsGrid.Size = new Size(591, 302);
			this.ItemsGrid.StandardTab = true;
			this.ItemsGrid.TabIndex = 2;
			this.resolutionTipBrowser.Dock = DockStyle.Bottom;
			this.resolutionTipBrowser.Location = new Point(3, 257);
			this.resolutionTipBrowser.MinimumSize = new Size(20, 20);
			this.resolutionTipBrowser.Name = App.Core.StringTable.њ();
			this.resolutionTipBrowser.ScriptErrorsSuppressed = true;
			this.resolutionTipBrowser.Size = new Size(591, 93);
			this.resolutionTipBrowser.TabIndex = 3;
			this.secondaryGrid.AllowUserToAddRows = false;
			this.secondaryGrid.AllowUserToDeleteRows = false;
			secondaryAlternatingRowStyle.BackColor = Color.WhiteSmoke;
			this.secondaryGrid.AlternatingRowsDefaultCellStyle = secondaryAlternatingRowStyle;
			this.secondaryGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders;
			this.secondaryGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			secondaryDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
			secondaryDefaultCellStyle.BackColor = SystemColors.Window;
			secondaryDefaultCellStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			secondaryDefaultCellStyle.ForeColor = SystemColors.ControlText;
			secondaryDefaultCellStyle.SelectionBackColor = SystemColors.MenuBar;
			secondaryDefaultCellStyle.SelectionForeColor = SystemColors.ControlText;
			secondaryDefaultCellStyle.WrapMode = DataGridViewTriState.False;
			this.secondaryGrid.DefaultCellStyle = secondaryDefaultCellStyle;
			this.secondaryGrid.Dock = DockStyle.Fill;
			this.secondaryGrid.EditMode = DataGridViewEditMode.EditProgrammatically;
			this.secondaryGrid.GridColor = SystemColors.Control;
			this.secondaryGrid.nb = null;
			this.secondaryGrid.Location = new Point(3, 48);
			this.secondaryGrid.Name = App.Core.StringTable.н();
			secondaryRowHeaderStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			secondaryRowHeaderStyle.BackColor = SystemColors.Control;
			secondaryRowHeaderStyle.Font = new Font(App.Core.StringTable.л(), 8.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			secondaryRowHeaderStyle.ForeColor = SystemColors.WindowText;
			secondaryRowHeaderStyle.SelectionBackColor = SystemColors.Highlight;
			secondaryRowHeaderStyle.SelectionForeColor = SystemColors.HighlightText;
			secondaryRowHeaderStyle.WrapMode = DataGridViewTriState.False;
			this.secondaryGrid.RowHeadersDefaultCellStyle = secondaryRowHeaderStyle;
			this.secondaryGrid.RowHeadersVisible = false;
			secondaryRowStyle.Alignment = DataGridViewContentAlignment.TopLeft;
			this.secondaryGrid.RowsDefaultCellStyle = secondaryRowStyle;
			this.secondaryGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			this.secondaryGrid.Size = new Size(591, 209);
			this.secondaryGrid.TabIndex = 7;
			this.imageList.ColorDepth = ColorDepth.Depth8Bit;
			this.imageList.ImageSize = new Size(16, 16);
			this.imageList.TransparentColor = Color.Transparent;
			this.AutoScaleDimensions = new SizeF(6f, 13f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.secondaryGrid);
			this.Controls.Add(this.resolutionTipBrowser);
			this.Controls.Add(this.ItemsGrid);
			this.Controls.Add(this.headerPanel);
			this.Name = App.Core.StringTable.ћ();
			this.Padding = new Padding(3);
			this.Size = new Size(597, 353);
			this.headerPanel.ResumeLayout(false);
			this.headerPanel.PerformLayout();
			this.toolbarPanel.ResumeLayout(false);
			this.toolbarPanel.PerformLayout();
			this.statusToolStrip.ResumeLayout(false);
			this.statusToolStrip.PerformLayout();
			((ISupportInitialize) this.ItemsGrid).EndInit();
			((ISupportInitialize) this.secondaryGrid).EndInit();
			this.ResumeLayout(false);
		}
	}
}
