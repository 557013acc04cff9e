/*
 * A wizard step control kept in a two-way chain of pages. Each page stores raw previous and next
 * links, but the public PreviousPage and NextPage getters pass over pages flagged SkipThisPage.
 * HasPreviousPage, HasNextPage and the CanMove/CanFinish checks build on those getters and on the
 * overridable DoesPageContainValidData. Derived pages override the update and validation methods,
 * signal changes through RaiseStatusChanged and mark bad input with error helpers that share one
 * ErrorProvider. Index depends on a Navigator assigned through the internal setter.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using System.Drawing.Printing;

using Navigator = DocumentTools.WizardNavigator;

namespace Pelvera.DocKIT.Controls
{
    public class Page : UserControl
    {
        /// <summary>
        /// Raised only through RaiseStatusChanged, with this page as the argument, so derived pages
        /// decide when listeners hear of a change.
        /// </summary>
        public event StatusChangedDelegate StatusChanged;

        private Navigator m_Navigator;

        private string m_Title;

        private string m_Description;

        private bool m_HasDataChanged;

        private bool m_IsDirty;

        private bool m_SkipThisPage;

        /// <summary>
        /// When true, CanMoveBack also requires DoesPageContainValidData; when false, moving back
        /// needs no validation.
        /// </summary>
        private bool _isRequireValidationOnBack;

        /// <summary>
        /// Raw links that include skipped pages; the NextPage setter fills both directions.
        /// </summary>
        private Page m_PreviousPage;

        private Page m_NextPage;

        private ErrorProvider errorProvider1;

        private IContainer components;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            // Setting Font to null makes the control fall back to its inherited font, and the old
            // font is disposed only when the control no longer refers to it, so a font still in
            // use is not freed.
            System.Drawing.Font fnt = disposing ? this.Font : null;
            if(fnt != null)
            {
                this.Font = null;
                if (!object.ReferenceEquals(fnt, this.Font))
                    fnt.Dispose();
                fnt = null;
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            this.errorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0);
            this.Name = "Page";
            this.Size = new System.Drawing.Size(534, 230);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion


        public Page()
        {
            InitializeComponent();

            m_NextPage = null;
            m_PreviousPage = null;

            // A new page starts with HasDataChanged true, so its view counts as stale until
            // UpdateView clears it, and with IsDirty false until something marks it.
            m_HasDataChanged = true;
            m_IsDirty = false;

            m_SkipThisPage = false;
            _isRequireValidationOnBack = false;
        }

        [Browsable(false)]
        public Navigator Navigator
        {
            get { return m_Navigator; }

            internal set { m_Navigator = value; }
        }

        [Description("The string to be displayed as step title")]
        [Category("WizargPage")]
        public string Title
        {
            get { return m_Title; }
            set { m_Title = value; }
        }

        [Description("The string to be displayed as step description")]
        [Category("WizargPage")]
        public string Description
        {
            get { return m_Description; }
            set { m_Description = value; }
        }

        [Browsable(false)]
        public int Index
        {
            // The getter dereferences the navigator directly, so Navigator must be assigned before
            // Index is read.
            get { return m_Navigator.IndexOfPage(this); }
        }

        [Browsable(false)]
        public Page PreviousPage
        {
            get
            {
                if (m_PreviousPage == null)
                {
                    return null;
                }
                
                // Recurses through consecutive skipped pages: in A, B (skipped), C, C.PreviousPage
                // returns B.PreviousPage, which is A; if every earlier page is skipped the result
                // is null.
                if (m_PreviousPage.SkipThisPage)
                {
                    return m_PreviousPage.PreviousPage;
                }
                
                return m_PreviousPage;
            }
        }

        [Browsable(false)]
        public Page NextPage
        {
            get
            {
                if (m_NextPage == null)
                {
                    return null;
                }

                // Mirrors PreviousPage, so a page followed only by skipped pages reports no next
                // page and can finish.
                if (m_NextPage.SkipThisPage)
                {
                    return m_NextPage.NextPage;
                }
                
                return m_NextPage;
            }

            internal set
            {
                m_NextPage = value;

                if (value != null)
                {
                    // The back-link is set here, so assigning each page's NextPage in order builds
                    // the whole chain; PreviousPage has no setter.
                    value.m_PreviousPage = this;
                }
            }
        }

        [Browsable(false)]
        public bool HasPreviousPage
        {
            get { return !(PreviousPage == null); }
        }

        [Browsable(false)]
        public bool HasNextPage
        {
            get { return !(NextPage == null); }
        }

        [Browsable(false)]
        public bool SkipThisPage
        {
            get { return m_SkipThisPage; }
            set { m_SkipThisPage = value; }
        }

        [Browsable(false)]
        public bool HasDataChanged
        {
            get { return m_HasDataChanged; }
            set { m_HasDataChanged = value; }
        }

        [Browsable(false)]
        public bool IsDirty
        {
            get { return m_IsDirty; }
            set { m_IsDirty = value; }
        }

        public bool IsRequireValidationOnBack
        {
            get { return _isRequireValidationOnBack; }

            set { _isRequireValidationOnBack = value; }
        }

        /// <summary>
        /// Matches the exact runtime type, so derived types do not match. Walks the raw links,
        /// skipped pages included, forward from the next page and then backward from the previous
        /// one, and returns null if nothing matches.
        /// </summary>
        public Page FindInstanceOf(Type PageType)
        {
            Page tmpPage = m_NextPage;
            while (tmpPage != null)
            {
                if (tmpPage.GetType().Equals(PageType))
                {
                    return tmpPage;
                }
                else
                {
                    tmpPage = tmpPage.m_NextPage;
                }
            }

            tmpPage = m_PreviousPage;
            while (tmpPage != null)
            {
                if (tmpPage.GetType().Equals(PageType))
                {
                    return tmpPage;
                }
                else
                {
                    tmpPage = tmpPage.m_PreviousPage;
                }
            }

            return null;
        }

        /// <summary>
        /// The base versions of UpdateView and Update only clear HasDataChanged and IsDirty; an
        /// override that skips the base call leaves its flag set.
        /// </summary>
        public virtual void UpdateView()
        {
            m_HasDataChanged = false;
        }

        public virtual bool DoesPageContainValidData()
        {
            return true;
        }

        public virtual void Update()
        {
            m_IsDirty = false;
        }

        internal bool CanMoveBack()
        {
            if (!HasPreviousPage || !IsRequireValidationOnBack)
            {
                return true;
            }

            return DoesPageContainValidData();
        }

        internal bool CanMoveNext()
        {
            // Next needs a following unskipped page and Finish needs none, so on any page at most
            // one of the two can be true.
            return (HasNextPage && DoesPageContainValidData());
        }

        internal bool CanFinish()
        {
            return (!HasNextPage && DoesPageContainValidData());
        }

        protected void RaiseStatusChanged()
        {
            if (StatusChanged != null)
            {
                StatusChanged(this);
            }
        }

        /// <summary>
        /// Set error for the control
        /// </summary>
        /// <param name="control">Control for which the error has to be set</param>
        /// <param name="Message">Error text</param>
        protected void SetError(Control control, string Message)
        {
            // The icon sits to the right of the control, and the same text also appears in a
            // warning box titled with the containing form's caption, so the control must already
            // be on a form.
            this.errorProvider1.SetIconAlignment(control, ErrorIconAlignment.MiddleRight);
            this.errorProvider1.SetError(control, Message);

            //Show message box for user visibility of this error
            MessageBox.Show(Message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// Clear error for the control
        /// </summary>
        /// <param name="control">Control for which error has to cleared</param>
        protected void ClearError(Control control)
        {
            // An empty message removes the icon for this control only; ClearAllErrors removes
            // every icon at once.
            this.errorProvider1.SetError(control, "");
        }

        /// <summary>
        /// Get error for the control
        /// </summary>
        /// <param name="control">Control for which error has to fetched</param>
        /// <returns>Error message</returns>
        protected string GetError(Control control)
        {
            return this.errorProvider1.GetError(control);
        }

        protected void ClearAllErrors()
        {
            this.errorProvider1.Clear();
        }
    }
}
