/*
 * Contract to open or create a package, write file streams carrying created and modified dates
 * into it, and dispose it.
 */
using System;

namespace ListExport
{
    internal partial interface IArchiveWriter
    {
        void OpenOrCreate(string packagePath);
        bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate);
        void Dispose();
    }
}
