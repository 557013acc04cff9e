/*
 * Builds a read-only snapshot of a SharePoint user or group from one of four sources: a REST node
 * iterator, a single REST navigator, a SOAP XML element, or a client-object User. Each constructor
 * maps that source's field names onto the same properties. PrincipalType comes from an integer
 * cast, a content type ID prefix, or the IsDomainGroup attribute, depending on the source. Compare
 * then matches a string against the identifying properties.
 */
using System;
using System.Xml;
using System.Xml.XPath;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    public class SPPrincipalCache
    {
        public int ID { get; private set; }
        
        public string Name { get; private set; }
        
        public string Title { get; private set; }

        public string LoginName { get; private set; }        

        public string Notes { get; private set; }

        public bool IsSiteAdmin { get; private set; }

        public bool IsDomainGroup { get; private set; }

        public string Email { get; private set; }

        public SPPrincipalType Type { get; private set; }

        public string TrimmedLoginName { get; private set; }

        public string Description { get; private set; }

        /// <summary>
        /// Case-insensitive prefix match on the content type ID. For example, "0x010B01" gives
        /// SharePointGroup. Null, whitespace or any other prefix gives None.
        /// </summary>
        internal static SPPrincipalType GetPrincipalType(string ContentTypeID)
        {
            if (String.IsNullOrWhiteSpace(ContentTypeID))
            {
                return SPPrincipalType.None;
            }
            if (ContentTypeID.StartsWith("0x010A", StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.User;
            }
            else if (ContentTypeID.StartsWith("0x010B", StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.SharePointGroup;
            }
            else if (ContentTypeID.StartsWith("0x010C", StringComparison.InvariantCultureIgnoreCase))
            {
                return SPPrincipalType.SecurityGroup;
            }
            return SPPrincipalType.None;
        }

        /// <summary>
        /// TryParse leaves false on unparsable input, so only a value parsing as true gives
        /// SecurityGroup. Everything else, including empty, gives User.
        /// </summary>
        private SPPrincipalType GetType(string type)
        {
            bool isdomGroup;
            Boolean.TryParse(type, out isdomGroup);
            if (isdomGroup)
            {
                return SPPrincipalType.SecurityGroup;
            }
            return SPPrincipalType.User;
        }
        /// <summary>
        /// Each node the iterator yields overwrites every property, so the last node wins. An empty
        /// iterator leaves ID 0 and the strings null. d:Id and d:PrincipalType are read with
        /// ValueAsInt straight off SelectSingleNode, so both elements must be present.
        /// </summary>
        public SPPrincipalCache(XPathNodeIterator iterator)
        {
            while (iterator.MoveNext())
            {
                this.ID = iterator.Current.SelectSingleNode("d:Id", SPClaimsContext.DefaultNamespaces).ValueAsInt;
                this.Title = iterator.Current.SelectSingleNode("d:Title", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                this.LoginName = iterator.Current.SelectSingleNode("d:LoginName", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                // Name mirrors LoginName in this source.
                this.Name = this.LoginName;
                this.Email = iterator.Current.SelectSingleNode("d:Email", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
                // The integer is cast to the enum unchecked, so values outside the enum's members
                // pass through as-is.
                this.Type = (SPPrincipalType)iterator.Current.SelectSingleNode("d:PrincipalType", SPClaimsContext.DefaultNamespaces).ValueAsInt;
                if (!String.IsNullOrEmpty(this.LoginName))
                {
                    this.TrimmedLoginName = SPClaimsContext.GetTrimmedLoginName(this.LoginName);
                }
                else
                {
                    this.TrimmedLoginName = String.Empty;
                }
            }
        }

        /// <summary>
        /// int.Parse throws on an empty or non-numeric d:Id. The login name comes from d:UserName,
        /// the email from d:EMail, and the type from the content type prefix.
        /// </summary>
        public SPPrincipalCache(XPathNavigator navigator)
        {
            string ids = navigator.SelectSingleNode("d:Id", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.ID = int.Parse(ids);
            this.Name = navigator.SelectSingleNode("d:Name", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.Title = navigator.SelectSingleNode("d:Title", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.LoginName = navigator.SelectSingleNode("d:UserName", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.Email = navigator.SelectSingleNode("d:EMail", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty();
            this.Type = GetPrincipalType(navigator.SelectSingleNode("d:ContentTypeId", SPClaimsContext.DefaultNamespaces).GetNodeValueOrEmpty());
            if (!String.IsNullOrEmpty(this.LoginName))
            {
                this.TrimmedLoginName = SPClaimsContext.GetTrimmedLoginName(this.LoginName);
            }
            else
            {
                this.TrimmedLoginName = String.Empty;
            }
        }

        /// <summary>
        /// Int32.Parse throws when the ID attribute is missing or not numeric. Title copies Name.
        /// </summary>
        public SPPrincipalCache(XmlElement document)
        {
            string ids = document.GetAttributeValueOrEmpty("ID");
            this.ID = Int32.Parse(ids);
            this.Name = document.GetAttributeValueOrEmpty("Name");
            this.Title = this.Name;
            this.Description = document.GetAttributeValueOrEmpty("Description");
            this.LoginName = document.GetAttributeValueOrEmpty("LoginName");
            this.Notes = document.GetAttributeValueOrEmpty("Notes");
            bool isSiteAdmin;
            Boolean.TryParse(document.GetAttributeValueOrEmpty("IsSiteAdmin"), out isSiteAdmin);
            this.IsSiteAdmin = isSiteAdmin;
            bool isDomainGroup;
            Boolean.TryParse(document.GetAttributeValueOrEmpty("IsDomainGroup"), out isDomainGroup);
            this.IsDomainGroup = isDomainGroup;
            this.Email = document.GetAttributeValueOrEmpty("Email");
            // Having the IsDomainGroup attribute at all marks a user or domain group, while its
            // absence means a SharePoint group. For example, IsDomainGroup="True" gives
            // SecurityGroup and "False" gives User.
            if (document.HasAttribute("IsDomainGroup"))
            {
                this.Type = GetType(document.GetAttributeValueOrEmpty("IsDomainGroup"));
            }
            else
            {
                this.Type = SPPrincipalType.SharePointGroup;
            }
        }

        /// <summary>
        /// Name takes the user's LoginName while LoginName and Email both take the user's Email.
        /// </summary>
        internal SPPrincipalCache(User user)
        {
            this.ID = user.Id;
            this.Name = user.LoginName;
            this.Title = user.Title;
            LoginName = user.Email;
            Email = user.Email;
            Type = (SPPrincipalType)user.PrincipalType;
            if (!String.IsNullOrEmpty(Name))
            {
                this.TrimmedLoginName = SPClaimsContext.GetTrimmedLoginName(this.Name);
                // When trimming leaves Name unchanged, ignoring case, TrimmedLoginName falls back
                // to LoginName, which holds the email here.
                if (this.TrimmedLoginName.Equals(this.Name, StringComparison.InvariantCultureIgnoreCase))
                {
                    this.TrimmedLoginName = LoginName;
                }
            }
            else
            {
                this.TrimmedLoginName = String.Empty;
            }
        }

        /// <summary>
        /// Checks LoginName and Name, then Email, then Title, all ignoring case with invariant
        /// culture. A null targetUser never matches, because instance Equals returns false for a
        /// null argument.
        /// </summary>
        public bool Compare(String targetUser)
        {
            if (LoginName.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase)
                || Name.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (this.Email.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            if (this.Title.Equals(targetUser, StringComparison.InvariantCultureIgnoreCase))
            {
                return true;
            }
            return false;
        }
    }
}
