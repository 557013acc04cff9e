/*
 * Wraps a WebBrowser, docked to fill the control, in a user control that acts as a wizard page.
 * The IWizardPage members expose the page name, a settable description and loaded flag, the
 * control itself as View and the browser as ContentView.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ActivityViews
{
	public partial class ActivityPageBrowserView : System.Windows.Forms.UserControl, IWizardPage
	{
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.WebBrowser webBrowser;
		public string pageViewName;
		public string description;
		public bool isLoaded;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.webBrowser = new System.Windows.Forms.WebBrowser();
			this.SuspendLayout();
			this.webBrowser.AllowWebBrowserDrop = false;
			this.webBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
			this.webBrowser.IsWebBrowserContextMenuEnabled = false;
			this.webBrowser.Location = new System.Drawing.Point(3, 3);
			this.webBrowser.MinimumSize = new System.Drawing.Size(20, 20);
			this.webBrowser.Name = "ContentBrowserView";
			this.webBrowser.Size = new System.Drawing.Size(453, 225);
			this.webBrowser.TabIndex = 0;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.webBrowser);
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
			this.Name = "ActivityPageBrowserView";
			this.Padding = new System.Windows.Forms.Padding(3);
			this.Size = new System.Drawing.Size(459, 231);
			this.ResumeLayout(false);
		}

		public ActivityPageBrowserView()
		{
			InitializeComponent();
			this.pageViewName   = string.Empty;
			this.description = string.Empty;
			this.isLoaded = false;
		}

		/// <summary>
		/// The name becomes PageViewName; description starts empty and isLoaded false until a
		/// caller sets them through the interface.
		/// </summary>
		public ActivityPageBrowserView(string name)
		{
			InitializeComponent();
			this.pageViewName   = name;
			this.description = string.Empty;
			this.isLoaded = false;
		}
		#region IWizardPage Members
		string IWizardPage.PageViewName
		{
			get
			{
				return pageViewName;
			}
		}

		string IWizardPage.Description
		{
			get
			{
				return description;
			}
			set
			{
				description = value;
			}
		}

		bool IWizardPage.IsLoaded
		{
			get
			{
				return isLoaded;
			}
			set
			{
				isLoaded = value;
			}
		}

		#endregion

		/// <summary>
		/// Typed as object, so callers must cast to WebBrowser to use it.
		/// </summary>
		public object Browser
		{
			get
			{
				return this.webBrowser;
			}
		}

		public object ViewReference
		{
			get
			{
				return this;
			}
		}

		object IWizardPage.View => ViewReference;

		object IWizardPage.ContentView => Browser;
	}
}
