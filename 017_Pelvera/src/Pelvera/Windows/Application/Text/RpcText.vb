' Decodes encoded field names and splits multi-value strings from an RPC import; neither function
' lets an error escape, the first falling back to a less decoded name, the second logging the
' failing piece and going on.
Imports System
Imports System.Collections.Generic
Imports System.Xml
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.Text

  Public Module RpcText

    ''' <summary>
    ''' Replaces each _xHHHH_ escape, dropping seven characters per escape, so Due_x0020_Date
    ''' becomes Due Date; on any exception, such as a short tail or non-hex code, it tries
    ''' XmlConvert.DecodeName on the original, else returns it unchanged.
    ''' </summary>
    Public Function GetRpcInternalName(ByVal internalName As String) As String
      Dim encodedName As String = internalName
      Try
        Dim idx As Integer = encodedName.IndexOf("_x")
        Dim hexCode As String
        While idx >= 0
          hexCode = "&H" & encodedName.Substring(idx + 2, 4)
          encodedName = encodedName.Substring(0, idx) + Chr(hexCode) + encodedName.Substring(idx + 7)
          idx = encodedName.IndexOf("_x", idx + 1)
        End While
      Catch
        Try
          encodedName = XmlConvert.DecodeName(internalName)
        Catch
          encodedName = internalName
        End Try
      End Try
      Return encodedName
    End Function

    Public Function SplitRpcMultiValueString(ByVal value As String) As String()
      ' A piece ending in the double separator joins the next piece with a plain separator instead
      ' of ending an item; blank items are dropped and leftover text is kept.
      Dim vals As String() = value.Split(New String() {My.Resources.Language.RpcMultiValueStringSeparatorWithSpace}, StringSplitOptions.None)
      Dim result As List(Of String) = New List(Of String)
      Dim tmpString As String = String.Empty
      For Each val As String In vals
        Try
          If (val.EndsWith(My.Resources.Language.RpcMultiValueStringDoubleSeparator)) Then
            tmpString &= val + My.Resources.Language.RpcMultiValueStringSeparator
          Else
            tmpString &= val
            If (Not String.IsNullOrEmpty(tmpString.Trim())) Then
              result.Add(tmpString)
            End If
            tmpString = String.Empty
          End If
        Catch ex As Exception
          ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Language.RpcImportModuleTitle, My.Resources.Language.RpcMultiValueDivisionErrorDetail, ex.Message)
        End Try
      Next
      If (Not String.IsNullOrEmpty(tmpString.Trim())) Then
        result.Add(tmpString)
      End If
      Return result.ToArray()
    End Function

  End Module

End Namespace
