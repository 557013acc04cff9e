Imports System.IO
Imports System.Xml.XPath
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement

''' <summary>
''' Definition of a field
''' </summary>
Partial Public Class FieldDefinition

    ''' <summary>
    ''' Reads the settings of a field from its schema
    ''' </summary>
    Partial Public Class FieldSchemaReader

#Region "Private Variables"

        'Holds the current setting

        'Holds all the settings

        'True once the settings are read

#End Region

#Region "Private Procedures"

        ''' <summary>
        ''' Returns the value attribute of the node selected from the xml
        ''' </summary>
        ''' <param name="xml">Xml to read</param>
        ''' <param name="xpath">XPath of the node</param>
        ''' <returns>Attribute value or an empty string</returns>
        Private Function ReadXmlAttribute(ByVal xml As String, ByVal xpath As String) As String
            ' An empty string comes back when the node is missing, when it has no value attribute,
            ' or when the xml cannot be parsed, so callers cannot tell these cases apart.
            Dim attributeValue As String = String.Empty
            Try
                Using reader As New StringReader(xml)
                    Dim document As New XPathDocument(reader)
                    Dim navigator As XPathNavigator = document.CreateNavigator()
                    Dim node As XPathNavigator = navigator.SelectSingleNode(xpath)
                    If node IsNot Nothing Then
                        ' GetAttribute looks the attribute up with no namespace and gives an empty
                        ' string when it is absent.
                        attributeValue = node.GetAttribute(ResourceStrings.ValueAttributeName(), "")
                    End If
                End Using
            Catch ex As Exception
                ' The failure is logged with the xml and xpath and not rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReaderLogTitle(), ResourceStrings.ReadAttributeFailed(), ex.Message, xml, xpath)
            End Try
            Return attributeValue
        End Function

#End Region

#Region "Properties"

        Friend ReadOnly Property IsLoaded() As Boolean
            Get
                Return _isLoaded
            End Get
        End Property

        Friend ReadOnly Property PrimarySetting() As FieldSetting
            Get
                Return _currentTerm
            End Get
        End Property

        Friend ReadOnly Property AllSettings() As List(Of FieldSetting)
            Get
                ' The list itself is returned, so changes made by a caller change the settings
                ' held here.
                Return _settings
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Holds a single setting of the field
        ''' </summary>
        Public Class FieldSetting

            Public Name As String
            Public Value As String
            ''' <summary>
            ''' Option is bracketed because it is a keyword in Visual Basic.
            ''' </summary>
            Public [Option] As String

            Public Sub New(ByVal settingName As String, ByVal settingValue As String, ByVal settingOption As String)
                Name = settingName
                Value = settingValue
                [Option] = settingOption
            End Sub

        End Class

    End Class

    Friend Structure ListItemInfo

        Public ObjectName As String
        Public ObjectType As RemoteObjectType
        Public Id As Integer

        ''' <summary>
        ''' Id stays 0 when no item id is given.
        ''' </summary>
        Friend Sub New(ByVal name As String, ByVal remoteType As RemoteObjectType, Optional ByVal itemId As Integer = 0)
            ObjectName = name
            ObjectType = remoteType
            Id = itemId
        End Sub

    End Structure

End Class

End Namespace
