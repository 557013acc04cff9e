/*
 * Parses an HTML string into a list of text values on a separate single-threaded-apartment thread,
 * which the WinForms WebBrowser control requires. doParsing starts that thread, blocks until it
 * ends, then returns the list the worker stored in the shared field. The worker writes the HTML
 * into a fresh document, keeps elements whose text starts with a given prefix, and adds their text
 * with a given substring removed and trimmed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    class ParseHTML
    {
        /// <summary>
        /// Shared between the calling and worker threads; it stays empty unless the worker reaches
        /// its final assignment.
        /// </summary>
        List<string> ReturnString = new List<string>();
        public ParseHTML() { }

        public List<string> doParsing(string html)
        {
            Thread t = new Thread(this.TParseMain);
            t.ApartmentState = ApartmentState.STA;
            t.Start(html);
            // Joining before the return ensures the worker's assignment to ReturnString is visible
            // here.
            t.Join();
            return ReturnString;
           
        }

        private void TParseMain(object html)
        {
       

                using (WebBrowser w = new WebBrowser() {DocumentText = XPlicaListManagement15.br.clu()})
                {
                HtmlDocument d = w.Document.OpenNew(true);
                d.Write((string)html);
               
               
                List<string> oReturnString = new List<string>();
               
                foreach (HtmlElement loHtElmnt in d.GetElementsByTagName(XPlicaListManagement15.br.clv()))
                {
                    // Null or whitespace-only text is skipped before the prefix test.
                    if (loHtElmnt.InnerText != null && loHtElmnt.InnerText.Trim() != String.Empty  && loHtElmnt.InnerText.StartsWith(XPlicaListManagement15.br.clw()))
                    {
                      string Field =  loHtElmnt.InnerText.Replace(XPlicaListManagement15.br.clx(), "").Trim();
                    
                      oReturnString.Add(Field);
                    }
                }

                // The list is published only after the loop finishes, so callers never see a
                // partly filled list.
                ReturnString= oReturnString;
                }
        }
    }
}
