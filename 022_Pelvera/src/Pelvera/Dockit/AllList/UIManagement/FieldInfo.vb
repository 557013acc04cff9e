' Holds the descriptive data for one field (display name, internal name, category, type text and
' numeric and rich-text flags) and renders it as text with the category appended in brackets.
' Every value is set through the constructor, and any property can be changed afterwards.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Pelvera.Common.Logging
Imports System.Drawing
Imports System.IO.Packaging
Imports Pelvera.Dockit.AllList.Updating
Imports Newtonsoft.Json.Linq
Imports Pelvera.Common
Imports Pelvera.Common.LicenseManagement
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.DMS.DocumentManagement
Imports Pelvera.Dockit.AllList.Exceptions
Imports Pelvera.SharePoint.Remoting
Namespace Pelvera.Dockit.AllList.UIManagement
''' <summary>
''' A plain data holder: no property setter checks its input, so any string property may be Nothing.
''' </summary>
Public Class FieldInfo
#Region "Properties"
    Private _FieldName As String
    Private _FieldInternalName As String
    Private _FieldCategory As String
    Private _FieldType As String
    ''' <summary>
    ''' Starts False, matching the constructor's optional default, so omitting the argument leaves
    ''' the field non-numeric.
    ''' </summary>
    Private _IsNumericField As Boolean = False
    Private _IsRichText As Boolean = False
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Example: FieldName "Title" with FieldCategory "Core" gives "Title [Core]". The &amp;
    ''' operator treats Nothing as an empty string, so unset values do not throw here.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return FieldName & " [" & FieldCategory & "]"
    End Function
    ''' <summary>
    ''' Uses the same bracketed format as ToString, but with the internal name in place of the
    ''' display name.
    ''' </summary>
    Public Function InternalName() As String
        Return FieldInternalName & " [" & FieldCategory & "]"
    End Function
    Public Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal Value As String)
            _FieldName = Value
        End Set
    End Property
    Public Property FieldInternalName() As String
        Get
            Return _FieldInternalName
        End Get
        Set(ByVal Value As String)
            _FieldInternalName = Value
        End Set
    End Property
    Public Property FieldCategory() As String
        Get
            Return _FieldCategory
        End Get
        Set(ByVal Value As String)
            _FieldCategory = Value
        End Set
    End Property
    Public Property FieldType() As String
        Get
            Return _FieldType
        End Get
        Set(ByVal Value As String)
            _FieldType = Value
        End Set
    End Property
    Public Property IsNumericField() As Boolean
        Get
            Return _IsNumericField
        End Get
        Set(ByVal Value As Boolean)
            _IsNumericField = Value
        End Set
    End Property
    Public Property IsRichText() As Boolean
        Get
            Return _IsRichText
        End Get
        Set(ByVal Value As Boolean)
            _IsRichText = Value
        End Set
    End Property
    ''' <summary>
    ''' Note the argument order: the category comes second and the internal name third, which
    ''' differs from the order the properties are declared in. Callers passing positional arguments
    ''' must follow this order.
    ''' </summary>
    Public Sub New(ByVal fieldName As String, ByVal fieldCategory As String, ByVal internalName As String, ByVal fieldType As String, Optional ByVal isNumericField As Boolean = False, Optional ByVal isRichText As Boolean = False)
        Me.FieldName = fieldName
        Me.FieldCategory = fieldCategory
        Me.FieldInternalName = internalName
        Me.FieldType = fieldType
        Me.IsNumericField = isNumericField
        Me.IsRichText = isRichText
    End Sub
#End Region
End Class
End Namespace
