using System.Collections.Generic;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core
{
    /// <summary>
    /// Represents the person or group available in the User Information List of a site collection. 
    /// </summary>
    public sealed class SPUserInformation
    {
        /// <summary>
        /// Create an instance of SPUserInformation with the PeopleManager class output
        /// </summary>
        /// <param name="navigator">Navigator of the People Manager ResolvePrincipalInCurrentDomain class output</param>
        public SPUserInformation(XPathNavigator navigator)
        {
            // Each property is matched by key in the profile's Cells list; a missing key leaves
            // that property empty rather than null.
            UserName = navigator.SelectSingleNode("d:Cells/d:element[d:Key = 'PreferredName']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            AccountName = navigator.SelectSingleNode("d:Cells/d:element[d:Key = 'AccountName']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            SipAddress = navigator.SelectSingleNode("d:Cells/d:element[d:Key = 'SipAddress']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
            UserProfileId = navigator.SelectSingleNode("d:Cells/d:element[d:Key = 'UserProfile_GUID']/d:Value", SPClaimsContext.DefaultNamespaces).ValueOrEmpty();
        }

        /// <summary>
        /// Create an instance of SPUserInformation
        /// </summary>
        /// <param name="userName"></param>
        /// <param name="accountName"></param>
        /// <param name="sipAddress"></param>
        /// <param name="userProfileId"></param>
        public SPUserInformation(string userName, string accountName, string sipAddress, string userProfileId)
        {
            // Values are stored as given, so null arguments stay null, unlike the navigator
            // constructor.
            UserName = userName;
            AccountName = accountName;
            SipAddress = sipAddress;
            UserProfileId = userProfileId;
        }

        /// <summary>
        /// Gets the display name of the User.
        /// </summary>
        public string UserName
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the login name of the User.
        /// </summary>
        public string AccountName
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the sip address of the SPUserInformation's User.
        /// </summary>
        public string SipAddress
        {
            get;
            private set;
        }


        /// <summary>
        /// Gets the User Profile ID of the SPUserInformation's User.
        /// </summary>
        public string UserProfileId
        {
            get;
            private set;
        }
    }
}
