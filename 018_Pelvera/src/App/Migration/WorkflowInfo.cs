/*
 * Carries the settings for one workflow as a mutable set of properties: text fields, list, site,
 * web and feature identifiers, four flags, a permission list and the workflow kind, with no checks
 * or logic in any accessor.
 */
namespace App.Migration {
	public class WorkflowInfo {
		public string Title {
			get { return title; }
			set { title = value; }
		}

		public string Description {
			get { return description; }
			set { description = value; }
		}

		public string Category {
			get { return category; }
			set { category = value; }
		}

		/// <summary>
		/// Guid.Empty marks an identifier that has not been set, and SiteId, WebId and FeatureId
		/// keep the same default until a caller assigns them.
		/// </summary>
		public System.Guid ListId {
			get { return listId; }
			set { listId = value; }
		}

		public string BaseUrl {
			get { return baseUrl; }
			set { baseUrl = value; }
		}

		public System.Guid SiteId {
			get { return siteId; }
			set { siteId = value; }
		}

		public System.Guid WebId {
			get { return webId; }
			set { webId = value; }
		}

		public System.Guid FeatureId {
			get { return featureId; }
			set { featureId = value; }
		}

		public bool IsHidden {
			get { return isHidden; }
			set { isHidden = value; }
		}

		public bool IsDefault {
			get { return isDefault; }
			set { isDefault = value; }
		}

		public bool IsReadOnly {
			get { return isReadOnly; }
			set { isReadOnly = value; }
		}

		public bool IsEnabled {
			get { return isEnabled; }
			set { isEnabled = value; }
		}

		/// <summary>
		/// Each instance starts with its own empty list, but the setter accepts any list, including
		/// null, so callers can replace it or share it.
		/// </summary>
		public System.Collections.Generic.List<string> Permissions {
			get { return permissions; }
			set { permissions = value; }
		}

		public WorkflowType WorkflowKind {
			get { return workflowKind; }
			set { workflowKind = value; }
		}

		/// <summary>
		/// The explicit numbers fix each kind's integer value, so List, with value 0, is what
		/// WorkflowKind holds when nothing is set.
		/// </summary>
		public enum WorkflowType {
			List = 0,
			Reusable = 1,
			Site = 2
		}

		private string title = string.Empty;
		private string description = string.Empty;
		private string category = string.Empty;
		private System.Guid listId = System.Guid.Empty;
		private string baseUrl = string.Empty;
		private System.Guid siteId = System.Guid.Empty;
		private System.Guid webId = System.Guid.Empty;
		private System.Guid featureId = System.Guid.Empty;
		private bool isHidden;
		private bool isDefault;
		private bool isReadOnly;
		private bool isEnabled;
		private System.Collections.Generic.List<string> permissions = new System.Collections.Generic.List<string>();
		private WorkflowType workflowKind;
	}
}
