' Converts objects of type T to and from XML with an XmlSerializer for T, either through files
' (Serialize and Deserialize on a path) or in memory (GetXmlNode and LoadXml on an XmlNode). Every
' method catches its own exceptions and sends them to ErrorLog.ActiveErrorLogWriter instead of
' rethrowing. A caller therefore sees a failure only as an unchanged file or a default result.
' ActiveErrorLogWriter has to be assigned beforehand, because the catch blocks call it directly.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports Pelvera.Office.Application.Logging

Namespace Pelvera.Office.Application.Data
    Public Class XmlSerializationManager(Of T)

#Region " Serialization "

        ''' <summary>
        ''' FileMode.Create truncates any .tmp file left behind by an earlier interrupted save
        ''' instead of failing on it.
        ''' </summary>
        Public Shared Sub Serialize(ByVal serializableObject As T, ByVal absoluteFilePath As String)
            Dim absoluteFileStream As FileStream = Nothing
            Dim serializer As XmlSerializer = Nothing

            Try
                ' The document is written to a temporary file first and then swapped in, so a
                ' failed save leaves the existing file intact.
                absoluteFileStream = New FileStream(absoluteFilePath & ".tmp", FileMode.Create)
                serializer = New XmlSerializer(GetType(T))
                serializer.Serialize(absoluteFileStream, serializableObject)
                absoluteFileStream.Flush()
                ' The stream is closed before Replace or Move, because both need the temporary
                ' file released.
                absoluteFileStream.Close()
                If File.Exists(absoluteFilePath) Then
                    ' Passing Nothing as the backup name keeps no backup copy. For example, saving
                    ' to settings.xml swaps settings.xml.tmp into place, and only settings.xml is
                    ' left.
                    File.Replace(absoluteFilePath & ".tmp", absoluteFilePath, Nothing)
                Else
                    File.Move(absoluteFilePath & ".tmp", absoluteFilePath)
                End If
            Catch ex As Exception
                ' Only the target path and message are logged. The caller gets no signal that the
                ' save failed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "Serialize", absoluteFilePath, ex.Message)
            Finally
                If Not absoluteFileStream Is Nothing Then
                    absoluteFileStream.Dispose()
                    absoluteFileStream = Nothing
                End If
                serializer = Nothing
            End Try
        End Sub

#End Region

#Region " Deserialization "

        ''' <summary>
        ''' Returns the default of T (Nothing for reference types) when the file does not exist or
        ''' cannot be read or parsed, so callers must treat that result as "no saved data".
        ''' </summary>
        Public Shared Function Deserialize(ByVal absoluteFilePath As String) As T
            Dim serializableObject As T = Nothing
            If File.Exists(absoluteFilePath) Then
                Dim absoluteFileStream As FileStream = Nothing
                Dim serializer As XmlSerializer = Nothing
                Try
                    absoluteFileStream = New FileStream(absoluteFilePath, FileMode.Open, FileAccess.Read)
                    serializer = New XmlSerializer(GetType(T))
                    serializableObject = CType(serializer.Deserialize(absoluteFileStream), T)
                    absoluteFileStream.Close()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "Deserialize", absoluteFilePath, ex.Message)
                Finally
                    If Not absoluteFileStream Is Nothing Then
                        absoluteFileStream.Dispose()
                        absoluteFileStream = Nothing
                    End If
                    serializer = Nothing
                End Try
            End If
            Return serializableObject
        End Function

#End Region

#Region " XML Node Serialization "

        ''' <summary>
        ''' Serializes into a string, reloads it as an XmlDocument and selects one node. An empty or
        ''' Nothing xpath yields the root element. A non-matching xpath or any error yields Nothing.
        ''' </summary>
        Public Shared Function GetXmlNode(ByVal serializableObject As T, ByVal xpath As String) As XmlNode
            Dim objectXmlDocument As XmlDocument = Nothing
            Dim serialziedXmlNode As XmlNode = Nothing
            Dim serializableObjectStream As MemoryStream = Nothing
            Dim serializableObjectTextWriter As StringWriter = Nothing
            Dim serializer As XmlSerializer = Nothing
            Try
                serializableObjectStream = New MemoryStream()
                serializableObjectTextWriter = New StringWriter()
                serializer = New XmlSerializer(GetType(T))
                serializer.Serialize(serializableObjectTextWriter, serializableObject)
                serializableObjectStream.Flush()
                serializableObjectStream.Close()
                objectXmlDocument = New XmlDocument()
                objectXmlDocument.LoadXml(serializableObjectTextWriter.ToString())
                If String.IsNullOrEmpty(xpath) Then
                    serialziedXmlNode = objectXmlDocument.DocumentElement
                Else
                    ' SelectSingleNode returns the first match in document order.
                    serialziedXmlNode = objectXmlDocument.SelectSingleNode(xpath)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "GetXmlNode", xpath, ex.Message)
            Finally
                If Not serializableObjectStream Is Nothing Then
                    serializableObjectStream.Dispose()
                    serializableObjectStream = Nothing
                End If
                If Not serializableObjectTextWriter Is Nothing Then
                    serializableObjectTextWriter.Flush()
                    serializableObjectTextWriter.Close()
                    serializableObjectTextWriter.Dispose()
                    serializableObjectTextWriter = Nothing
                End If
                objectXmlDocument = Nothing
                serializer = Nothing
            End Try
            Return serialziedXmlNode
        End Function

#End Region

#Region "XmlDeserialization"

        ''' <summary>
        ''' Uses the node's namespace URI as the serializer's default namespace, so a namespaced
        ''' element still maps onto T. Returns the default of T if deserialization fails.
        ''' </summary>
        Public Shared Function LoadXml(ByVal node As XmlNode) As T
            Dim serializableObject As T = Nothing
            Dim serializer As XmlSerializer = Nothing
            Try
                serializer = New XmlSerializer(GetType(T), node.NamespaceURI)
                serializableObject = CType(serializer.Deserialize(New XmlNodeReader(node)), T)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("XmlSerializationManager", "GetXmlNode", node.OuterXml, ex.Message)
            Finally
                serializer = Nothing
            End Try
            Return serializableObject
        End Function

#End Region

    End Class
End Namespace
