/*
 * Declares five public enums and no logic. Several members carry explicit numbers, which fixes
 * their integer values.
 */
using System.Web;
using System.Web.Hosting;
using System.Web.Configuration;
using Pelvera.Dockit.Importing;
using Pelvera.Dockit.Importing.Remoting;

namespace Pelvera.Dockit.Importing.Remoting {
    #region Enums



    public enum AuthenticationMode{
        /// <summary>
        /// Only None is numbered, so Windows, Passport and Forms take 1, 2 and 3 in order.
        /// </summary>
        None=0,Windows,Passport,Forms
    }
	
	
    public enum CheckInType{
        MinorCheckin=0,MajorCheckin=1,OverwriteCheckin=2
    }

	
    public enum WindowsAuthenticationType{
        Unknown=0,
        Anonymous=1,
        Basic=2,
        Digest=3,
        Ntlm=4,
        Negotiate=5
    }



    /// <summary>
    /// No values are given, so LoginName is 0, DisplayName is 1 and Email is 2.
    /// </summary>
    public enum UserIDQueryType{
        LoginName,
        DisplayName,
        Email
    }
    
    public enum Status{
        /// <summary>
        /// NotVerified is 0, so it is the default value of an unassigned Status field.
        /// </summary>
        NotVerified=0,
        Exists=1,
        NotFound=2,
        LicenseFeatureNotPurchased=3
    }
    #endregion




}
