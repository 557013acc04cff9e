namespace ActivityViews {
    partial class FormulaEditor {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormulaEditor));
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem("Concatenate", 0);
            this.richTextBox = new System.Windows.Forms.RichTextBox();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.columnHeader = new System.Windows.Forms.ColumnHeader();
            this.suggestionsList = new System.Windows.Forms.ListView();
            this.SuspendLayout();
            // 
            // RTB
            // 
            this.richTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.richTextBox.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.richTextBox.Location = new System.Drawing.Point(0, 0);
            this.richTextBox.Name = "RTB";
            this.richTextBox.Size = new System.Drawing.Size(242, 150);
            this.richTextBox.TabIndex = 0;
            this.richTextBox.Text = "=";
            this.richTextBox.TextChanged += new System.EventHandler(this.OnRichTextBoxTextChanged);
            this.richTextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnRichTextBoxKeyDown);
            this.richTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.OnRichTextBoxKeyPress);
            this.richTextBox.KeyUp += new System.Windows.Forms.KeyEventHandler(this.OnRichTextBoxKeyUp);
            // 
            // imageList1
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "excel_fx.png");
            // 
            // columnHeader
            // 
            this.columnHeader.Width = 138;
            // 
            // SuggestionsList
            // 
            this.suggestionsList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.suggestionsList.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader});
            this.suggestionsList.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.suggestionsList.FullRowSelect = true;
            this.suggestionsList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.suggestionsList.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1});
            this.suggestionsList.LargeImageList = this.imageList;
            this.suggestionsList.Location = new System.Drawing.Point(3, 3);
            this.suggestionsList.Name = "SuggestionsList";
            this.suggestionsList.Size = new System.Drawing.Size(138, 97);
            this.suggestionsList.SmallImageList = this.imageList;
            this.suggestionsList.TabIndex = 1;
            this.suggestionsList.UseCompatibleStateImageBehavior = false;
            this.suggestionsList.View = System.Windows.Forms.View.Details;
            this.suggestionsList.Visible = false;
            this.suggestionsList.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.OnSuggestionSelectionChanged);
            this.suggestionsList.DoubleClick += new System.EventHandler(this.OnSuggestionDoubleClick);
            this.suggestionsList.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnSuggestionKeyDown);
            // 
            // RTBTextControl
            // 
            this.Controls.Add(this.suggestionsList);
            this.Controls.Add(this.richTextBox);
            this.Name = "RTBTextControl";
            this.Size = new System.Drawing.Size(242, 150);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.RichTextBox richTextBox;
        private string[] functionNames = new string[] { "GetTime","GetMonth", "Right", "Left", "LTrim", "RTrim", "GetYear", "GetDay", "GetDateDiff", "GetString", "GetFolderName", "Split", "If", "Concatenate" };
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.ColumnHeader columnHeader;
        private string functionList = "Concatenate \n Right \n Left \n RTrim \n LTrim \n GetString \n If \n GetFolderName \n Split \n GetDay \n GetMonth \n GetYear \n GetTime \n GetDateDiff";
        private System.Windows.Forms.ListView suggestionsList;
        private string currentWord = "";
        private Pelvera.DocKIT.Controls.ColumnManagerSettings columnSettings = new Pelvera.DocKIT.Controls.ColumnManagerSettings();
        private System.Collections.Generic.List<string> propertyNames = new System.Collections.Generic.List<string>();
        private bool showSuggestions = true;
        private System.Random random;
        private int caretPosition;
        private System.Collections.Generic.List<TextToken> tokens;
    }
}
