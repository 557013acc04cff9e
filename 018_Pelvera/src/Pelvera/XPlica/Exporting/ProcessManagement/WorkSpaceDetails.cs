using System;
using System.Security;
using System.Collections.Generic;
using Pelvera.Office.DocumentViewer.FolderExplorer;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.Utilities;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Analysis;
using XPlicaListManagement15;
using Field = Pelvera.SharePoint.Remoting.SPField;
using List = Pelvera.SharePoint.Remoting.SPList;
using Version = Pelvera.SharePoint.Remoting.SPVersion;
using View = Pelvera.SharePoint.Remoting.SPView;
using Pelvera.Windows.Common;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// This class holds the instance of the workspaces in SharePoint 2013.
    /// </summary>
    public class WorkSpaceDetails
    {
        /// <summary>
        /// Plain data holder: every property reads and writes its backing field without checks, so
        /// any value, including null, is stored as given.
        /// </summary>
        private string _sourceInstanceID = null;
        private string _targetInstanceID = null;
        private string _targetWorkspaceUrl;
        private string _sourceWorkspaceUrl;
        private string _sourceWorkspaceTitle;
        private string _targetWorkspaceTitle;
        /// <summary>
        /// Defaults to false until a caller sets it.
        /// </summary>
        private bool _isRecurring=false;

        /// <summary>
        /// Gets or sets the source instance ID.
        /// </summary>
        /// <value>
        /// The source instance ID.
        /// </value>
        public string SourceInstanceID
        {
            get { return _sourceInstanceID; }
            set { _sourceInstanceID = value; }
        }

        /// <summary>
        /// Gets IsRecurring
        /// </summary>
        /// <value>
        /// True or False
        /// </value>
        public bool IsRecurring
        {
            get { return _isRecurring; }
            set { _isRecurring = value; }
        }

        /// <summary>
        /// Gets or sets the target instance ID.
        /// </summary>
        /// <value>
        /// The target instance ID.
        /// </value>
        public string TargetInstanceID
        {
            get { return _targetInstanceID; }
            set { _targetInstanceID = value; }
        }

        /// <summary>
        /// Gets or sets the source workspace URL.
        /// </summary>
        /// <value>
        /// The source workspace URL.
        /// </value>
        public string SourceWorkspaceUrl
        {
            get { return _sourceWorkspaceUrl; }
            set { _sourceWorkspaceUrl = value; }
        }

        /// <summary>
        /// Gets or sets the target workspace URL.
        /// </summary>
        /// <value>
        /// The target workspace URL.
        /// </value>
        public string TargetWorkspaceUrl
        {
            get { return _targetWorkspaceUrl; }
            set { _targetWorkspaceUrl = value; }
        }

        /// <summary>
        /// Gets or sets the title of the source workspace.
        /// </summary>
        /// <value>
        /// The title of the source workspace.
        /// </value>
        public string SourceWorkspaceTitle
        {
            get { return _sourceWorkspaceTitle; }
            set { _sourceWorkspaceTitle = value; }
        }

        /// <summary>
        /// Gets or sets the title of the target workspace.
        /// </summary>
        /// <value>
        /// The title of the target workspace.
        /// </value>
        public string TargetWorkspaceTitle
        {
            get { return _targetWorkspaceTitle; }
            set { _targetWorkspaceTitle = value; }
        }
    }
}
