/*
 * Holds the spreadsheet package for one workbook file. Either Create or Open must run before
 * WorkbookPart can be used: Create makes a new file with an empty workbook, and Open loads an
 * existing file for editing. Save2 then saves the workbook and closes the package. Failures in
 * Create and Open are logged rather than thrown, so the package and WorkbookPart may stay null.
 */
using System;
using Pelvera.SPListX.Exporting.Model;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using App.Resources;

namespace ExcelExport
{
    public partial class SpreadsheetWriter2
    {
        string filePath;
        SpreadsheetDocument xlPackage;

        internal WorkbookPart WorkbookPart;

        internal uint NextSheetId = 1;

        public SpreadsheetWriter2(string filePath)
        {
            this.filePath = filePath;
        }

        internal void Create()
        {
            try
            {
                // The package is created with autosave on, and a fresh Workbook element is
                // attached to the new part.
                xlPackage = global::DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Create(filePath, SpreadsheetDocumentType.Workbook, true);

                WorkbookPart = xlPackage.AddWorkbookPart();
                WorkbookPart.Workbook = new global::DocumentFormat.OpenXml.Spreadsheet.Workbook();
            }
            catch (System.Exception ex) { Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt25584Len16(), StringTable.DecodeAt4228Len28(), new string[] { ex.Message }); }
        }

        internal void Open()
        {
            try
            {
                xlPackage = global::DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(filePath, true);
                WorkbookPart = xlPackage.WorkbookPart;
            }
            catch (System.Exception ex) { Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.NewGuid(), StringTable.DecodeAt25584Len16(), StringTable.DecodeAt36168Len24(), new string[] { ex.Message }); }
        }

        internal void Save2()
        {
            // A writer whose Create or Open never succeeded has no package, so saving is skipped
            // without error.
            if (xlPackage != null)
            {
                xlPackage.WorkbookPart.Workbook.Save();
                xlPackage.Close();
            }
        }

        public string FilePath { get { return filePath; } }
    }
}
