/*
 * Describes a spreadsheet data source: the file, sheet, filter string and field list, a
 * ContentTable that holds the data, and a Read method that returns a bool.
 */
using System;

namespace DocumentTools
{
    public interface ISpreadsheetSource 
    {
        String FileName
        {
            get;
            set;
        }

        String SheetName
        {
            get;
            set;
        }

        String FilterString
        {
            get;
            set;
        }

        String Fields
        {
            get;
            set;
        }

        System.Data.DataTable ContentTable
        {
            get;
            set;
        }

        bool Read();
    }

    
}
