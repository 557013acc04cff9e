/*
 * Holds the URL, the list id and the SPWebPart for one web part, as plain settable properties.
 */
using System;
using System.Web.Services;
using System.Data.OleDb;
using System.Windows.Forms;

using Microsoft.SharePoint.Client;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Security.Cryptography;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application;

using Pelvera.SharePoint.Remoting;
using Pelvera.DMS;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using SP = Microsoft.SharePoint.Client;
using System.Net.Security;
using System.Web.UI;

using XL15 = WF.RaltaTix.Cloud.Exporting.Source;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
   public partial class WebpartInfo
    {
        private string _url = string.Empty;
        /// <summary>
        /// Starts as Guid.Empty until a list id is assigned, just as Url starts as an empty string
        /// rather than null.
        /// </summary>
        private Guid _listID = Guid.Empty;
        public string Url
        {
            get { return _url; }
            set { _url = value; }
        }
        public SPWebPart WebPart
        {
            get { return _webPart; }
            set { _webPart = value; }
        }
      
        public Guid ListID
        {
            get { return _listID; }
            set { _listID = value; }
        }
       
    }

}
