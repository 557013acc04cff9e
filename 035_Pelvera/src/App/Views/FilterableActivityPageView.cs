using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace App.Views
{
    public partial class FilterableActivityPageView : UserControl, IAdvancedPageView, IBannerPage, IPageView
    {
        public FilterableActivityPageView()
        {
            InitializeComponent();
            this.ContentPageViewName = string.Empty;
            this.Description = string.Empty;
            this.Loaded = false;
            // Only the parameterless constructor preselects index 1 in both combo boxes,
            // Destination Path and Advanced; the named constructor leaves them unselected.
            this.ContentFiltertoolStripComboBox.SelectedIndex = 1;
            this.ContentViewByToolStripComboBox.SelectedIndex = 1;
        }

        /// <summary>
        /// Unlike the parameterless constructor, this one sets no SelectedIndex, so both combo
        /// boxes start with no selection.
        /// </summary>
        public FilterableActivityPageView(string PageViewName)
        {
            InitializeComponent();
            this.ContentPageViewName = PageViewName;
            this.Description = string.Empty;
            this.Loaded = false;
        }

        ///<summary>Gets the target status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.FilterControl
        {
            get { return ContentFiltertoolStripComboBox; }
        }

        ///<summary>Gets the error status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.ErrorControl
        {
            get { return ErrorstoolStripButton; }
        }

        ///<summary>Gets the ignore status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.IgnoredControl
        {
            get { return IgnorestoolStripButton; }
        }

        ///<summary>Gets the warning status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.WarningControl
        {
            get { return WarningstoolStripButton; }
        }

        ///<summary>Gets the success status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.SuccessControl
        {
            get { return SuccessestoolStripButton; }
        }

        ///<summary>Gets the Status filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.StatusControl
        {
            get { return DetailedtoolStrip; }
        }

        ///<summary>Gets the Group By control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.GroupByControl
        {
            // Returns the Group By label, not a selector; callers get the label item itself.
            get { return GroupBYtoolStripLabel; }
        }

        ///<summary>Gets the Resolution tip browser filter control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.ResolutionTipBrowserControl
        {
            get { return WebBrowser; }
        }

        ///<summary>Gets the Show Resolution Tip control of the Advanced Grid Page View.</summary>
        object IAdvancedPageView.ShowResolutionTipControl
        {
            get { return ResolutionTiptoolStripButton; }
        }

        /// <summary>
        /// This button starts checked but hidden in the designer.
        /// </summary>
        object IAdvancedPageView.SimpleViewControl
        {
            get { return SimpleViewToolStripButton; }
        }

        /// <summary>
        /// This button starts hidden and unchecked.
        /// </summary>
        object IAdvancedPageView.AdvancedViewControl
        {
            get { return AdvancedViewToolStripButton; }
        }

        /// <summary>
        /// Returns the View label item, while ViewFilterControl returns the matching combo box.
        /// </summary>
        object IAdvancedPageView.ViewByControl
        {
            get { return ContentViewByToolStripLabel; }
        }

        object IAdvancedPageView.ViewFilterControl
        {
            get { return ContentViewByToolStripComboBox; }
        }

        ///<summary>Gets or sets the text for the content banner.</summary>
        string IBannerPage.BannerText
        {
            get { return ContentBanner.Text; }
            set { ContentBanner.Text = value; }
        }

        string IPageView.PageViewName
        {
            get { return ContentPageViewName; }
        }

        string IPageView.Description
        {
            get { return Description; }
            set { Description = value; }
        }

        bool IPageView.IsLoaded
        {
            get { return Loaded; }
            set { Loaded = value; }
        }

        public object Grid
        {
            get { return ContentGrid; }
        }

        public object Page
        {
            get { return this; }
        }

        ///<summary>Gets or sets the text displayed in the bottom of the content grid.</summary>
        string IBannerPage.FooterText
        {
            get { return string.Empty; }
            set { }
        }

        /// <summary>
        /// Wired to the view combo box's VisibleChanged event in the designer.
        /// </summary>
        private void ContentViewByToolStripComboBoxVisibleChanged(object sender, EventArgs e)
        {
        }

        private string ContentPageViewName;
        private string Description;
        private bool Loaded;
    }
}
