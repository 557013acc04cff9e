' Converts objects of type T to and from XML with XmlSerializer. Serialize and Deserialize work on
' files, while GetXmlNode serializes an object into a fresh in-memory XmlDocument and picks out a
' node that LoadXml can turn back into a T. Each call builds its own serializer, and nothing is
' kept between calls. Caught exceptions are logged through ErrorLog.ActiveErrorLogWriter, not
' rethrown, and the functions then return Nothing, which is the default value when T is a value
' type.
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Xml.XPath

Namespace Pelvera.Windows.Application.Data

''' <summary>
''' Has methods to serialize & deserialize an object using the annotations of System.Xml.Serialization.dll.
''' Can also derive XmlDocuments from a serializable object and can get the "serializable object" equivalent for 
''' a corresponding XmlNode in the original or modified XmlDocument .
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Public Class XmlSerializationManager(Of T)

    ''' <summary>Saves an object to a file in XML format.</summary>
    ''' <param name="serializableObject"></param>
    ''' <param name="absoluteFilePath"></param>
    ''' <remarks></remarks>
    Public Shared Sub Serialize(ByVal serializableObject As T, ByVal absoluteFilePath As String)

        Dim stream As FileStream = Nothing
        Dim serializer As XmlSerializer = Nothing

        Try
            ' The document is written to a temporary file first and then swapped in, so a failed
            ' save leaves the existing file intact.
            stream = New FileStream(absoluteFilePath & ".tmp", FileMode.Create)
            serializer = New XmlSerializer(GetType(T))
            serializer.Serialize(stream, serializableObject)
            stream.Flush()
            ' The temporary file must be closed before File.Replace or File.Move can take it.
            stream.Close()
            If File.Exists(absoluteFilePath) Then
                ' With no backup path, File.Replace overwrites the target and keeps no copy of its
                ' old contents; a first save, with no target yet, uses File.Move instead.
                File.Replace(absoluteFilePath & ".tmp", absoluteFilePath, Nothing)
            Else
                File.Move(absoluteFilePath & ".tmp", absoluteFilePath)
            End If
        Catch ex As Exception
            ' The failure is only logged, so the caller cannot tell nothing was saved, and a .tmp
            ' file written before the failure can remain beside the target.
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameXmlSerializationManager, My.ErrorMessages.errCodeSerialize, absoluteFilePath, ex.Message)
        Finally
            If stream IsNot Nothing Then
                stream.Dispose()
                stream = Nothing
            End If
            serializer = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Returns Nothing when the file does not exist or cannot be read as a T; only the second case
    ''' is logged.
    ''' </summary>
    Public Shared Function Deserialize(absoluteFilePath As String) As T

        Dim serializableObject As T = Nothing

        If File.Exists(absoluteFilePath) Then
            Dim stream As FileStream = Nothing
            Dim serializer As XmlSerializer = Nothing

            Try
                stream = New FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read)
                serializer = New XmlSerializer(GetType(T))
                serializableObject = CType(serializer.Deserialize(stream), T)
                stream.Close()
            Catch ex As Exception
                Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
                errLogger.WriteToLog(My.ErrorMessages.errNameXmlSerializationManager, My.ErrorMessages.errCodeDeserialize, absoluteFilePath, ex.Message)
            Finally
                If stream IsNot Nothing Then
                    stream.Dispose()
                    stream = Nothing
                End If
                serializer = Nothing
            End Try
        End If

        Return serializableObject

    End Function
    ''' <summary>
    ''' Serializes the object to text, loads it into a new XmlDocument, and returns the root element
    ''' when xpath is empty, otherwise the first node xpath selects, or Nothing when none matches or
    ''' the XPath is invalid. The node belongs to the new document, so editing it leaves
    ''' serializableObject unchanged.
    ''' </summary>
    Public Shared Function GetXmlNode(serializableObject As T, xpath As String) As XmlNode

        Dim doc As XmlDocument
        Dim matchedNode As XmlNode = Nothing
        Dim serializer As XmlSerializer
        Dim memoryStream As MemoryStream = Nothing
        Dim stringwriter As StringWriter = Nothing

        Try
            memoryStream = New MemoryStream()
            stringwriter = New StringWriter()
            serializer = New XmlSerializer(GetType(T))
            serializer.Serialize(stringwriter, serializableObject)
            memoryStream.Flush()
            memoryStream.Close()

            doc = New XmlDocument()
            doc.LoadXml(stringwriter.ToString())

            If String.IsNullOrEmpty(xpath) Then
                matchedNode = doc.DocumentElement
            Else
                matchedNode = doc.SelectSingleNode(xpath)

            End If

        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameXmlSerializationManager, My.ErrorMessages.errCodeGetXmlNode, xpath, ex.Message)
        Finally
            If memoryStream IsNot Nothing Then
                memoryStream.Dispose()
                memoryStream = Nothing
            End If
            If stringwriter IsNot Nothing Then
                stringwriter.Flush()
                stringwriter.Close()
                stringwriter.Dispose()
                stringwriter = Nothing
            End If
            doc = Nothing
            serializer = Nothing

        End Try

        Return matchedNode

    End Function
    ''' <summary>
    ''' The node's namespace URI becomes the serializer's default namespace, so the node's elements
    ''' are read in that namespace; returns Nothing when the node cannot be read as a T.
    ''' </summary>
    Public Shared Function LoadXml(ByVal node As XmlNode) As T
        Dim defaultValue As T = Nothing
        Dim deserializedObject As T = defaultValue

        Dim serializer As XmlSerializer
        Try
            serializer = New XmlSerializer(GetType(T), node.NamespaceURI)
            deserializedObject = CType(serializer.Deserialize(New XmlNodeReader(node)), T)

        Catch ex As Exception
            Dim errLogger As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
            errLogger.WriteToLog(My.ErrorMessages.errNameXmlSerializationManager, My.ErrorMessages.errCodeGetXmlNode, node.OuterXml, ex.Message)
        Finally
            serializer = Nothing
        End Try

        Return deserializedObject
    End Function

End Class

End Namespace
