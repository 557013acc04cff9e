using System;
using System.Xml;
using System.Xml.XPath;
using App.Helpers;
using Pelvera.SharePoint.Core;

namespace App.Principals
{
    /// <summary>
    /// Represents a Security Group within a SharePoint site. 
    /// </summary>
    public class PrincipalInfo
    {
        /// <summary>
        /// Gets the ID of the Group.
        /// </summary>
        public int Id { get; private set; }

        /// <summary>
        /// Gets the name of the Group.
        /// </summary>
        public string Name { get; private set; }

       /// <summary>
       /// Gets the Title of the Group.
       /// </summary>
       public string Title { get; private set; }

       /// <summary>
       /// Gets the Login name of the Group.
       /// </summary>
        public string LoginName { get; private set; }

        /// <summary>
        /// Gets additional Notes to this Group specified in the Site.
        /// </summary>
        public string Notes { get; private set; }

        /// <summary>
        /// Gets a value indicating whether this Group has administrative privileges for the Site.
        /// </summary>
        public bool IsSiteAdmin { get; private set; }

        /// <summary>
        /// Gets a value indicating whether this Group is a domain group.
        /// </summary>
        public bool IsDomainGroup { get; private set; }

        /// <summary>
        /// Gets email address of this Security group.
        /// </summary>
        public string Email { get; private set; }

        /// <summary>
        /// Gets the type of the Principal.
        /// </summary>
        /// <value>
        /// The type.
        /// </value>
        public SPPrincipalType Type { get; private set; }

        /// <summary>
        /// Trimmed loginname. The value part after the pipe (|) character in Login Name.
        /// </summary>
        public string TrimmedLoginName { get; private set; }

        /// <summary>
        /// Security group description;
        /// </summary>
        public string Description
        {
            get;
            private set;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PrincipalInfo"/> class.
        /// </summary>
        /// <param name="e">The e.</param>
        public PrincipalInfo(XPathNodeIterator e)
        {
            while (e.MoveNext())
            {
                // Each node the iterator yields overwrites every property, so only the last node's
                // values remain; an empty iterator leaves all properties at their defaults, with
                // Id zero and the strings null.
                this.Id = e.Current.SelectSingleNode(Constants.ID, SharePointClient.DefaultNamespaces).ValueAsInt;
                this.Title = e.Current.SelectSingleNode(Constants.Title, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
                this.LoginName = e.Current.SelectSingleNode(Constants.Name, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
                // In this format Name is a copy of the login name rather than a separately read
                // value.
                this.Name = this.LoginName;
                this.Email = e.Current.SelectSingleNode(Constants.Email, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
                // The integer in the principal type node is cast straight to the enum, so a number
                // outside its defined members still lands in Type unchanged.
                this.Type = (SPPrincipalType)e.Current.SelectSingleNode(Constants.PrincipalType, SharePointClient.DefaultNamespaces).ValueAsInt;

                if (!string.IsNullOrEmpty(LoginName))
                {
                    this.TrimmedLoginName = SharePointClient.GetLastSegment(LoginName);
                }
                else
                {
                    this.TrimmedLoginName = string.Empty;
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PrincipalInfo"/> class.
        /// </summary>
        /// <param name="e">The e.</param>
        public PrincipalInfo(XPathNavigator e)
        {
            string id = e.SelectSingleNode(Constants.ID, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
            // int.Parse throws when the ID node is missing or empty, because the read value is
            // then an empty string; the constructor does not catch this.
            this.Id = int.Parse(id);

            this.Name = e.SelectSingleNode(Constants.PrefixedName, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
            this.Title = e.SelectSingleNode(Constants.Title, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
            this.LoginName = e.SelectSingleNode(Constants.LoginName, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
            this.Email = e.SelectSingleNode(Constants.Email, SharePointClient.DefaultNamespaces).GetValueOrEmpty();
            // The type here arrives as text and is mapped by prefix through ParsePrincipalType,
            // not cast from a number.
            this.Type = ParsePrincipalType(e.SelectSingleNode(Constants.PrincipalType, SharePointClient.DefaultNamespaces).GetValueOrEmpty());

            if (!string.IsNullOrEmpty(LoginName))
            {
                this.TrimmedLoginName = SharePointClient.GetLastSegment(LoginName);
            }
            else
            {
                this.TrimmedLoginName = string.Empty;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PrincipalInfo"/> class.
        /// </summary>
        /// <param name="e">The e.</param>
        public PrincipalInfo(XmlElement e)
        {
            string id = e.GetAttributeOrWarn(Constants.ID);
            // As above, a missing or non-numeric ID attribute makes int.Parse throw and stops
            // construction.
            this.Id = int.Parse(id);

            this.Name = e.GetAttributeOrWarn(Constants.ExtendedName);

            // This format gives a single name, so Title mirrors Name.
            this.Title = this.Name;
            this.Description = e.GetAttributeOrWarn(Constants.Description);

            this.LoginName = e.GetAttributeOrWarn(Constants.BareLoginName);

            this.Notes = e.GetAttributeOrWarn(Constants.Notes);

            bool siteAdmin;
            bool domainGroup;

            // TryParse leaves the flag false for a missing or unparsable attribute, so both flags
            // default to false instead of failing.
            bool.TryParse(e.GetAttributeOrWarn(Constants.IsSiteAdmin), out siteAdmin);
            this.IsSiteAdmin = siteAdmin;

            bool.TryParse(e.GetAttributeOrWarn(Constants.IsDomainGroup), out domainGroup);
            this.IsDomainGroup = domainGroup;

            this.Email = e.GetAttributeOrWarn(Constants.PrincipalEmail);
            
            // With no domain-group attribute the principal is taken to be a SharePoint group; when
            // the attribute is present, "true" marks a security group and any other value a user.
            if (e.HasAttribute(Constants.IsDomainGroup))
                this.Type = this.GetType(e.GetAttributeOrWarn(Constants.IsDomainGroup));
            else
                this.Type = SPPrincipalType.SharePointGroup;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PrincipalInfo"/> class.
        /// </summary>
        /// <param name="e">Client User object.</param>
        internal PrincipalInfo(Microsoft.SharePoint.Client.User e)
        {
            this.Id = e.Id;
            this.Name = e.LoginName;
            this.Title = e.Title;
            // LoginName comes from the e-mail here, so it is empty for principals that have no
            // e-mail, while the full login is kept in Name.
            this.LoginName = e.Email;
            this.Email = e.Email;
            this.Type = e.PrincipalType;

            if (!string.IsNullOrEmpty(Name))
            {
                this.TrimmedLoginName = SharePointClient.GetLastSegment(Name);
                // When the login has no segment separator, its last segment is the whole name; the
                // e-mail-based LoginName is used instead.
                if (this.TrimmedLoginName.Equals(this.Name, StringComparison.InvariantCultureIgnoreCase))
                    this.TrimmedLoginName = LoginName;
            }
            else
            {
                this.TrimmedLoginName = string.Empty;
            }
        }

        /// <summary>
        /// Anything other than a parsable "true" yields User, including empty or malformed input.
        /// </summary>
        private SPPrincipalType GetType(string type)
        {
            bool val;
            bool.TryParse(type, out val);
            if(val)
                return SPPrincipalType.SecurityGroup;
            else
                return SPPrincipalType.User;
        }

        /// <summary>
        /// Matching is by case-insensitive prefix, so values that only begin with one of the known
        /// tokens still map; blank or unknown text gives None.
        /// </summary>
        internal static SPPrincipalType ParsePrincipalType(string type)
        {
            if (string.IsNullOrWhiteSpace(type))
                return SPPrincipalType.None;
            else if (type.StartsWith(Constants.PrincipalUser, StringComparison.InvariantCultureIgnoreCase))
                return SPPrincipalType.User;
            else if (type.StartsWith(Constants.PrincipalSPGroup, StringComparison.InvariantCultureIgnoreCase))
                return SPPrincipalType.SharePointGroup;
            else if (type.StartsWith(Constants.PrincipalADGroup, StringComparison.InvariantCultureIgnoreCase))
                return SPPrincipalType.SecurityGroup;
            else
                return SPPrincipalType.None;
        }

        /// <summary>
        /// Comparison for User login Name or User Name. Case insensitive Comparison.
        /// </summary>
        /// <param name="loginNameOrUserName">UserName or Login Name for this User.</param>
        /// <returns>True - UserName or Login Name match with internal username or LoginName.</returns>
        public bool MatchesIdentity(string loginNameOrUserName)
        {
            // LoginName, Name, Email and Title are each dereferenced directly, so any of them left
            // null by a constructor throws here once the earlier checks fail; a null argument
            // simply never matches.
            if (LoginName.Equals(loginNameOrUserName, StringComparison.InvariantCultureIgnoreCase)
                 || Name.Equals(loginNameOrUserName, StringComparison.InvariantCultureIgnoreCase))
                return true;
            else if (Email.Equals(loginNameOrUserName, StringComparison.InvariantCultureIgnoreCase))
                return true;
            else if (Title.Equals(loginNameOrUserName, StringComparison.InvariantCultureIgnoreCase))
                return true;
            else
                return false;
        }
    }
}
