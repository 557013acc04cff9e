/*
 * Stores a task's site connection settings as attributes of one row in a table that
 * OldTaskSettings adds to its DataSet. String properties read "" when the row or value is missing,
 * and their setters store DBNull for "", so an empty value is left out rather than saved empty.
 * Boolean and enum properties fall back to fixed defaults in the same way, and every setter
 * creates the row before writing. The OneDrive user list is held beside the table, not in it.
 */
using System;
using System.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.CredentialManagement;
using Pelvera.DMS;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Text;

namespace Pelvera.Dockit.Importing.Model
{
    public class SiteDetails : SingleRowTable
    {
        /// <summary>
        /// Created once in the constructor. It is not one of the table's columns, so it is not
        /// saved with the row.
        /// </summary>
        public OneDriveUsers _users;

        internal SiteDetails()
        {
            m_DataTable = new DataTable(ModelConstants.STRUCTURE_SITEDETAILS);

            // Every column maps to an XML attribute. The provider and authentication columns hold
            // the enum values themselves.
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_SITEURL, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_ADMINCENTERURL, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_USECURRENTLYLOGGEDONUSER, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_DOMAINUSERNAME, typeof(string), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_SAVECREDENTIALS, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_HASSHAREDCREDENTIALS, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_PROVIDER, typeof(StsProvider), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_AUTHENTICATION, typeof(SPAuthenticationMode), "", MappingType.Attribute));
            // The user count is kept as text, not as a number.
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_ONEDRIVEUSERCOUNT, typeof(string), "", MappingType.Attribute));
            _users = new OneDriveUsers();
        }

        /// <summary>
        /// GenerateStructure reads this to add the table to the task's DataSet.
        /// </summary>
        internal DataTable Table
        {
            get { return m_DataTable; }
        }

        #region Public Properties

        public OneDriveUsers Users { get { return _users; } }

        /// <summary>
        /// Setting "" stores DBNull, which reads back as "", so a cleared URL and one never set
        /// look the same.
        /// </summary>
        public string URL
        {
            get
            {
                if (base.rowExists == false) { return ""; }

                m_FieldName = SharableConstants.METAXML_SITEURL;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return ""; }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_SITEURL;
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        public string AdminCenterURL
        {
            get
            {
                if (base.rowExists == false) { return ""; }

                m_FieldName = SharableConstants.METAXML_ADMINCENTERURL;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return ""; }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_ADMINCENTERURL;
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        public string OneDriveUsersCount
        {
            get
            {
                if (base.rowExists == false) { return ""; }

                m_FieldName = SharableConstants.METAXML_ONEDRIVEUSERCOUNT;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return ""; }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_ONEDRIVEUSERCOUNT;
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Builds the user-context text from the stored flag. DBNull or true gives
        /// IDCURRENTUSERCONTEXT. False with a domain user name gives IDDOMAINUSERCONTEXT, then the
        /// name in quotes, then IDUSERTAGLAST. False with no name gives "".
        /// </summary>
        public string UserContextType
        {
            get
            {
                m_FieldName = SharableConstants.METAXML_USECURRENTLYLOGGEDONUSER;
                if (m_DataRow[m_FieldName] == System.DBNull.Value || Convert.ToBoolean(m_DataRow[m_FieldName]))
                {
                    return ModelConstants.IDCURRENTUSERCONTEXT;
                }
                else
                {
                    // DomainUserName returns "" for DBNull, so an unset name gives the empty
                    // result.
                    var domainUserName = DomainUserName;
                    if (domainUserName != "")
                    {
                        return ModelConstants.IDDOMAINUSERCONTEXT + StringFormat.Quotes(domainUserName) + ModelConstants.IDUSERTAGLAST;
                    }
                    return "";
                }
            }
        }

        /// <summary>
        /// Defaults to true when nothing is stored, which matches how UserContextType treats
        /// DBNull.
        /// </summary>
        public bool UseCurrentlyLoggedOnUser
        {
            get
            {
                if (base.rowExists == false) { return true; }

                m_FieldName = SharableConstants.METAXML_USECURRENTLYLOGGEDONUSER;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return true; }
                return Convert.ToBoolean(m_DataRow[m_FieldName]);
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_USECURRENTLYLOGGEDONUSER;
                m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Reads false until a value is stored.
        /// </summary>
        public bool HasSharedCredentials
        {
            get
            {
                if (base.rowExists == false) { return false; }

                m_FieldName = SharableConstants.METAXML_HASSHAREDCREDENTIALS;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return false; }
                return Convert.ToBoolean(m_DataRow[m_FieldName]);
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_HASSHAREDCREDENTIALS;
                m_DataRow[m_FieldName] = value;
            }
        }

        public string DomainUserName
        {
            get
            {
                if (base.rowExists == false) { return ""; }

                m_FieldName = SharableConstants.METAXML_DOMAINUSERNAME;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return ""; }
                return m_DataRow[m_FieldName].ToString();
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_DOMAINUSERNAME;
                if (value == "")
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Like HasSharedCredentials, this reads false until a value is stored.
        /// </summary>
        public bool SaveCredentials
        {
            get
            {
                if (base.rowExists == false) { return false; }

                m_FieldName = SharableConstants.METAXML_SAVECREDENTIALS;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return false; }
                return Convert.ToBoolean(m_DataRow[m_FieldName]);
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_SAVECREDENTIALS;
                m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Setting the enum's default value stores DBNull, and reading DBNull returns the default,
        /// so the default round-trips without writing the attribute.
        /// </summary>
        public StsProvider Provider
        {
            get
            {
                if (base.rowExists == false) { return default(StsProvider); }

                m_FieldName = SharableConstants.METAXML_PROVIDER;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return default(StsProvider); }
                StsProvider xprovider = (StsProvider)m_DataRow[m_FieldName];
                return xprovider;
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_PROVIDER;
                if (value == default(StsProvider))
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Handles the default value the same way as Provider: it is stored as DBNull and read back
        /// as the default.
        /// </summary>
        public Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode Authentication
        {
            get
            {
                if (base.rowExists == false) { return default(SPAuthenticationMode); }

                m_FieldName = SharableConstants.METAXML_AUTHENTICATION;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return default(SPAuthenticationMode); }
                return (SPAuthenticationMode)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();

                m_FieldName = SharableConstants.METAXML_AUTHENTICATION;
                if (value == default(SPAuthenticationMode))
                    m_DataRow[m_FieldName] = System.DBNull.Value;
                else
                    m_DataRow[m_FieldName] = value;
            }
        }
        #endregion
    }
}
