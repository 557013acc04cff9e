' Provides helpers for RPC-style field text: decoding _xHHHH_ escapes in internal names and
' splitting ";#"-separated multi-value strings. Both return something for malformed input instead
' of throwing to the caller, except that a null value to the splitter throws at Split.
Imports System.Xml

Namespace Pelvera.Office.Application.Text

  Public Module RpcText

    Public Function GetRpcInternalName(ByVal internalName As String) As String
      Dim intIndex As Integer
      Dim strReplace As String
      Dim name As String = internalName
      Try
        ' Example: "My_x0020_Field" finds "_x" at 2 and parses "&H0020" as 32, which gives
        ' Chr(32), a space. It then drops 7 characters ("_x0020_"), leaving "My Field". A non-hex
        ' sequence or a too-short tail throws, and the method falls back to XmlConvert.DecodeName
        ' on the original name. If that also throws, the input is returned unchanged.
        intIndex = name.IndexOf("_x")
        While intIndex >= 0
          strReplace = "&H" & name.Substring(intIndex + 2, 4)
          name = name.Substring(0, intIndex) & Chr(CInt(strReplace)) & name.Substring(intIndex + 7)
          intIndex = name.IndexOf("_x", intIndex + 1)
        End While
      Catch
        Try
          name = XmlConvert.DecodeName(internalName)
        Catch
          name = internalName
        End Try
      End Try

      Return name
    End Function

    Public Function SplitRpcMultiValueString(ByVal value As String) As String()
      Dim result As String = value
      Dim rpcMultiValuesString As String = result
      Dim valueStrings() As String = rpcMultiValuesString.Split(New String() {";#"}, StringSplitOptions.None)
      Dim resultList As New List(Of String)
      Dim combinedValue As String = String.Empty
      For Each rpcValue As String In valueStrings
        Try
          ' A piece ending in ";" came from ";;#", so it is rejoined with "#" to the next piece.
          ' For example, "a;#b;;#c" becomes "a" and "b;#c". Blank or whitespace-only values are
          ' dropped.
          If rpcValue.EndsWith(";") Then
            combinedValue += rpcValue & "#"
          Else
            combinedValue += rpcValue
            If Not String.IsNullOrEmpty(combinedValue.Trim) Then
              resultList.Add(combinedValue)
            End If
            combinedValue = String.Empty
          End If
        Catch ex As Exception
          Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("RpcText", "SplitRpcMultiValueString", ex.Message)
        End Try
      Next

      ' Adds a value that was still being joined when the input ended.
      If Not String.IsNullOrEmpty(combinedValue.Trim) Then
        resultList.Add(combinedValue)
      End If

      Return resultList.ToArray
    End Function

  End Module

End Namespace
