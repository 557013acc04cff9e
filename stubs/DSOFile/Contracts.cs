// Stand-in for the DSOFile COM library (document properties of Office files): its contracts, with the members
// that the program's callers use. There is no COM here; OleDocumentPropertiesClass (DSOFile.cs) does the work.
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace DSOFile
{
    public enum dsoFileOpenOptions
    {
        dsoOptionDefault = 0,
        dsoOptionDontAutoCreate = 1,
        dsoOptionUseMBCStringsForNewSets = 2,
        dsoOptionOpenReadOnlyIfNoWriteAccess = 4
    }

    public enum dsoFilePropertyType
    {
        dsoPropertyTypeUnknown = 0,
        dsoPropertyTypeString = 1,
        dsoPropertyTypeLong = 2,
        dsoPropertyTypeDouble = 3,
        dsoPropertyTypeBool = 4,
        dsoPropertyTypeDate = 5
    }

    public interface _OleDocumentProperties
    {
        void Open(string sFileName, bool ReadOnly, dsoFileOpenOptions Options);
        void Close(bool SaveBeforeClose);
        void Save();
        SummaryProperties SummaryProperties { get; }
        CustomProperties CustomProperties { get; }
        object Icon { get; }
        string Name { get; }
        string Path { get; }
        bool IsReadOnly { get; }
        bool IsDirty { get; }
        bool IsOleFile { get; }
        string CLSID { get; }
        string ProgID { get; }
        string OleDocumentFormat { get; }
        string OleDocumentType { get; }
    }

    /// <summary>
    /// The library's creatable type: <c>new OleDocumentProperties()</c> makes an <see cref="OleDocumentPropertiesClass"/>.
    /// </summary>
    [ComImport, Guid("58968145-CF05-4341-995F-2EE093F6ABA3"), CoClass(typeof(OleDocumentPropertiesClass))]
    public interface OleDocumentProperties : _OleDocumentProperties
    {
    }

    public interface SummaryProperties
    {
        string Title { get; set; }
        string Subject { get; set; }
        string Author { get; set; }
        string Keywords { get; set; }
        string Comments { get; set; }
        string Template { get; }
        string LastSavedBy { get; set; }
        string RevisionNumber { get; }
        int TotalEditTime { get; }
        object DateLastPrinted { get; }
        object DateCreated { get; }
        object DateLastSaved { get; }
        int PageCount { get; }
        int WordCount { get; }
        int CharacterCount { get; }
        object Thumbnail { get; }
        string ApplicationName { get; }
        int DocumentSecurity { get; }
        string Category { get; set; }
        string PresentationFormat { get; }
        int ByteCount { get; }
        int LineCount { get; }
        int ParagraphCount { get; }
        int SlideCount { get; }
        int NoteCount { get; }
        int HiddenSlideCount { get; }
        int MultimediaClipCount { get; }
        string Manager { get; set; }
        string Company { get; set; }
        int CharacterCountWithSpaces { get; }
        bool SharedDocument { get; }
        string Version { get; }
        object DigitalSignature { get; }
    }

    public interface CustomProperties : IEnumerable
    {
        CustomProperty Add(string sPropName, ref object Value);
        int Count { get; }
        CustomProperty this[object Index] { get; }
        new IEnumerator GetEnumerator();
    }

    public interface CustomProperty
    {
        string Name { get; }
        dsoFilePropertyType Type { get; }
        object get_Value();
        void set_Value(ref object pvValue);
        void Remove();
    }
}
