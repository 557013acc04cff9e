using System.Xml.XPath;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents the OneDrive information
    /// </summary>
    public sealed class PersonalSiteInformation
    {
        /// <summary>
        /// Values compared against State, which holds the profile's instantiation state as text,
        /// not as a number.
        /// </summary>
        public const string UNINITIAZED_STATE = "0";
        public const string ENQUEUED_STATE = "1";
        public const string CREATED_STATE = "2";
        public const string DELETED_STATE = "3";

        /// <summary>
        /// Create an instance of PersonalSiteInformation with the PeopleManager class output
        /// </summary>
        /// <param name="navigator">Navigator of the People Manager ResolvePrincipalInCurrentDomain class output</param>
        public PersonalSiteInformation(XPathNavigator navigator)
        {
            // Every property falls back to an empty string when its node is absent, so a partial
            // profile response still builds an instance.
            Url = navigator.SelectSingleNode("d:PersonalUrl", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            // State and ProfileID come from the nested UserProfileProperties key/value list; the
            // others are top-level nodes of the same response.
            State = navigator.SelectSingleNode("d:UserProfileProperties/d:element[d:Key = 'SPS-PersonalSiteInstantiationState']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            ProfileID = navigator.SelectSingleNode("d:UserProfileProperties/d:element[d:Key = 'UserProfile_GUID']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            LoginName = navigator.SelectSingleNode("d:AccountName", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            EmailID = navigator.SelectSingleNode("d:Email", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            DisplayName = navigator.SelectSingleNode("d:DisplayName", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
        }

        /// <summary>
        /// Gets the url of the personal site collection.
        /// </summary>
        public string Url
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the instantiation state of the personal site collection.
        /// </summary>
        public string State
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the profile ID of the user.
        /// </summary>
        public string ProfileID
        {
            get;
            private set;
        }
        /// <summary>
        /// Gets the login name of the user.
        /// </summary>
        public string LoginName
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the email acccount of the user.
        /// </summary>
        public string EmailID
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the display name of the user.
        /// </summary>
        public string DisplayName
        {
            get;
            private set;  
        }
        
    }
}
