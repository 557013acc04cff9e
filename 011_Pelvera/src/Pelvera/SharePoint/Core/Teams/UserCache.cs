/*
 * Wraps one team member's user record, passed in as an untyped object, copying its fields into
 * private strings and a Guid at construction and logging instead of throwing if that fails.
 */
using System;
using System.Dynamic;
using Pelvera.Common;
using Pelvera.Common.Logging;

namespace Pelvera.SharePoint.Core.Teams
{
    /// <summary>
    /// This class represents a user member of a team.
    /// </summary>
    public class UserCache
    {
        string _userPrincipalName;
        string _surname;
        string _mobilePhone;
        string _mail;
        string _jobTitle;
        string _givenName;
        string _displayName;

        private Guid _id;

        private readonly TeamCache _teamCache;

        private object _user;

        internal UserCache(TeamCache teamCache, object user)
        {
            this._teamCache = teamCache;
            this._user = user;
            this.LoadProperties();
        }

        private void LoadProperties()
        {
            try
            {
                dynamic user = this._user;

                // Members are read through dynamic binding in this order, so a missing member or
                // an id that cannot convert to Guid throws, leaving this and every later field at
                // its default.
                this._id = user.id;
                this._displayName = user.displayName;
                this._givenName = user.givenName;
                this._jobTitle = user.jobTitle;
                this._mail = user.mail;
                this._mobilePhone = user.mobilePhone;
                this._surname = user.surname;
                this._userPrincipalName = user.userPrincipalName;
            }
            catch (Exception ex)
            {
                // The log entry carries Guid.Empty and only the exception message.
                LoggingService.Get().WriteError(Guid.Empty, "UserCache", "LoadProperties", ex.Message);
            }
        }
    }
}
