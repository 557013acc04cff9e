/*
 * Declares plain data types for a SOAP web service: a container for a list view's settings, three
 * SoapHeader subclasses that carry only string fields, and an empty SoapException subclass. None
 * of them has methods or logic, so each value is read or set by whatever code uses these types.
 */
using System;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using Microsoft.SharePoint;
using System.Collections.Specialized;
using Microsoft.SharePoint.Administration;
namespace Pelvera.XPlica.Services
{
    /// <summary>
    /// Container for View Details
    /// </summary>
    public class ViewDetails
    {
        public System.Collections.Specialized.StringCollection ViewFields;
        public string Title;
        public string ContentTypeID;
        public string ViewData;
        public string ViewQuery;
        public string ViewType;
        /// <summary>
        /// Unsigned, so a negative row limit cannot be stored.
        /// </summary>
        public uint RowLimit;
        public bool Paged;
        public bool DefaultView;
        public bool Scope;
        public bool PersonalView;
        public bool MobileView;
        public bool MobileDefaultView;
    }
    /// <summary>
    /// Web service header
    /// </summary>
    public class SPServiceHeader : SoapHeader
    {
        /// <summary>
        /// As public fields of a SoapHeader subclass, these are what the XML serializer writes into
        /// the header.
        /// </summary>
        public string ServiceTicket;
        public string ServiceParity;
        public string ServiceVersion;
    }
    public class SPMetadataUpdaterHeader : SoapHeader
    {
        public string ServiceTicket;
        public string RequestToken;
        public string RequestParity;
    }
    public class SPMetadataFetcherHeader : SoapHeader
    {
        public string ServiceTicket;
        public string FetchRequestParity;
    }
    /// <summary>
    /// Exception for LOB System
    /// </summary>
    public class LobSystemSoapException : System.Web.Services.Protocols.SoapException
    {
    }
}
