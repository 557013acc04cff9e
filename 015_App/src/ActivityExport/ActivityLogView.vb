' Fills the fields of one activity-tree node from the current row of an OleDb data reader, falling
' back to values from an XML summary document or to not-available placeholders. Each reader helper
' returns first and last activity text, size and count through ByRef parameters, and adjusts the
' caller's remaining-record counter. The helpers share state with the rest of the class.
' mCurrentKey decides whether the summary document overrides the row's size and count, and
' mNodeIndex tracks which node is being filled. mRootType and mRootUrl are fixed by the first
' record so that later site records can be recognized as subsites. The mode argument picks the
' path: 1 reads the row, 0 writes placeholders, and 2 forces a read in ReadPageRecordByMode.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Xml.XPath
Imports AdvancedSearchRuleWizard

Namespace ActivityExport

    Partial Public Class ActivityLogView
        Inherits AppCore.TreeWriterBase

#Region "Private Methods"

        ''' <summary>
        ''' Reads a page row only when it belongs to the given url. In mode 1, a row for another url
        ''' leaves every ByRef value except the two text values untouched, leaves mCurrentKey alone
        ''' and does not consume a remaining record, so the same row can be tried against another
        ''' url.
        ''' </summary>
        Private Sub ReadPageRecord(ByVal reader As OleDbDataReader, ByVal url As String, ByRef firstValue As String, ByRef lastValue As String, ByRef size As Double, ByRef count As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef itemType As String, ByRef nodeType As String, ByVal mode As Integer)
            firstValue = StringResources.EmptyText()
            lastValue = StringResources.EmptyText()
            Dim trimmedUrl As String = url.ToString()
            Dim summaryNode As XmlNode
            Dim separatorIndex As Object
            Dim navigator As XPathNavigator
            url = trimmedUrl.TrimEnd(New Char() {"/"c})
            ' The InvariantCulture comparison is case-sensitive, so a url that differs from the
            ' stored column only in letter case falls to the ElseIf, where nothing is read unless
            ' mode is 0.
            If reader IsNot Nothing AndAlso remaining > 0L AndAlso String.Equals(url, CStr(reader(StringResources.UrlColumn())), StringComparison.InvariantCulture) AndAlso mode = 1 Then
                firstValue = CStr(reader(StringResources.FirstDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.FirstTimeColumn()) & StringResources.DateTimeSuffix())
                lastValue = CStr(reader(StringResources.LastDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.LastTimeColumn()) & StringResources.DateTimeSuffix())
                ' A DBNull size or count becomes 0 instead of being passed to CDbl.
                size = CDbl(IIf(reader(StringResources.SizeColumn()) Is DBNull.Value, 0.0, reader(StringResources.SizeColumn())))
                count = CDbl(IIf(reader(StringResources.CountColumn()) Is DBNull.Value, 0.0, reader(StringResources.CountColumn())))
                ' The running key survives only when the row has no type or the root type equals
                ' the site name. Any typed row under another root clears it, which below starts a
                ' new node and lets the summary document supply size and count.
                mCurrentKey = CStr(IIf(reader(StringResources.TypeColumn()) Is DBNull.Value Or mRootType = ActivityLogView.Type.Site.ToString(), mCurrentKey, ""))
                ' Rows without a type are reported as folders, while typed rows keep the item type
                ' the caller passed in.
                itemType = CStr(IIf(reader(StringResources.TypeColumn()) Is DBNull.Value, ActivityLogView.Type.Folder.ToString(), itemType))
                ' The first record processed fixes the root. mRootType becomes the site text only
                ' when that row is typed as a site, and mRootUrl keeps its trimmed url for later
                ' subsite checks.
                If String.IsNullOrEmpty(mRootType) Then
                    mRootType = CStr(IIf(reader(StringResources.TypeColumn()) IsNot DBNull.Value AndAlso reader(StringResources.TypeColumn()) = ActivityLogView.Type.Site.ToString(), StringResources.SiteText(), ""))
                    mRootUrl = url
                ElseIf String.Equals(itemType, ActivityLogView.Type.Site.ToString()) Then
                    separatorIndex = url.LastIndexOf("/"c)
                    If String.Equals(mRootUrl, url.Substring(0, CInt(separatorIndex))) Then
                        nodeType = ActivityLogView.Type.SubSite.ToString()
                    End If
                End If
                ' An empty key marks the start of a new node: the node counter advances, and when
                ' a summary document is loaded, its totals replace the row's size and count.
                If String.IsNullOrEmpty(mCurrentKey) Then
                    mNodeIndex += 1
                    If mSummaryDocument IsNot Nothing Then
                        If String.Equals(mRootType, ActivityLogView.Type.Site.ToString()) Then
                            navigator = mSummaryDocument.CreateNavigator()
                            ' For a site root, the size query is built around the lowercased url.
                            ' The count query is taken as is and does not include the url.
                            size = CDbl(navigator.Evaluate(StringResources.SiteQueryStart() & url.ToLower() & StringResources.SiteSizeQueryEnd()))
                            count = CDbl(navigator.Evaluate(StringResources.SiteCountQuery()))
                        Else
                            ' Other roots look up the summary element for the url as written, not
                            ' lowercased. If no element matches, the row's size and count stand.
                            summaryNode = mSummaryDocument.SelectSingleNode(StringResources.NodeQueryStart() & url & StringResources.NodeQueryEnd())
                            If summaryNode IsNot Nothing Then
                                size = CDbl(summaryNode.Attributes(StringResources.SizeAttribute()).Value)
                                count = CDbl(summaryNode.Attributes(StringResources.CountAttribute()).Value)
                            End If
                        End If
                    End If
                End If
                ' Only a matched mode-1 row consumes a remaining record.
                remaining -= 1L
            ElseIf mode = 0 Then
                ' Mode 0 gives the not-available text for both values and the caller's default for
                ' size and count, and it still consumes one remaining record.
                firstValue = firstValue & StringResources.NotAvailableText()
                lastValue = lastValue & StringResources.NotAvailableText()
                size = defaultValue
                count = defaultValue
                ' The key is re-evaluated against the current row only while records remain, using
                ' the same rule as the read branch.
                If remaining > 0L Then
                    mCurrentKey = CStr(IIf(reader(StringResources.TypeColumn()) Is DBNull.Value Or mRootType = ActivityLogView.Type.Site.ToString(), mCurrentKey, ""))
                End If
                remaining -= 1L
            End If
        End Sub

        ''' <summary>
        ''' Variant of ReadPageRecord that skips the url match and root detection. It uses the
        ''' caller's nodeIndex and nodeType to decide whether a new node begins.
        ''' </summary>
        Private Sub ReadPageRecordByMode(ByVal reader As OleDbDataReader, ByVal url As String, ByRef firstValue As String, ByRef lastValue As String, ByRef size As Double, ByRef count As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef nodeIndex As Integer, ByRef nodeType As String, ByVal mode As Integer)
            firstValue = StringResources.EmptyText()
            lastValue = StringResources.EmptyText()
            ' Mode 2 enters the read branch without checking the reader or the remaining count, so
            ' a valid row must already be current.
            If (reader IsNot Nothing AndAlso remaining > 0L AndAlso mode = 1) Or mode = 2 Then
                firstValue = CStr(reader(StringResources.FirstDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.FirstTimeColumn()) & StringResources.DateTimeSuffix())
                lastValue = CStr(reader(StringResources.LastDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.LastTimeColumn()) & StringResources.DateTimeSuffix())
                size = CDbl(IIf(reader(StringResources.SizeColumn()) Is DBNull.Value, 0.0, reader(StringResources.SizeColumn())))
                count = CDbl(IIf(reader(StringResources.CountColumn()) Is DBNull.Value, 0.0, reader(StringResources.CountColumn())))
                ' The key is kept only while the caller is still on the same node index and that
                ' node is not a site. Otherwise the key is cleared and mNodeIndex jumps to the
                ' caller's index instead of incrementing; for example, mNodeIndex 3 with nodeIndex
                ' 4 clears the key and sets mNodeIndex to 4.
                mCurrentKey = CStr(IIf(mNodeIndex = nodeIndex AndAlso nodeType <> StringResources.SiteText(), mCurrentKey, ""))
                If String.IsNullOrEmpty(mCurrentKey) Then
                    mNodeIndex = nodeIndex
                End If
                If String.IsNullOrEmpty(mCurrentKey) AndAlso mSummaryDocument IsNot Nothing Then
                    Dim summaryNode As XmlNode
                    ' For site nodes, all four outputs come from the summary document. First and
                    ' last are evaluated from the same query, so both show the same number
                    ' followed by the unit suffix.
                    If String.Equals(nodeType, StringResources.SiteText()) Then
                        Dim navigator As XPathNavigator = mSummaryDocument.CreateNavigator()
                        size = CDbl(navigator.Evaluate(StringResources.SiteQueryStart() & url.ToLower() & StringResources.SiteSizeQueryEnd()))
                        count = CDbl(navigator.Evaluate(StringResources.SiteQueryStart() & url.ToLower() & StringResources.SiteCountQueryEnd()))
                        firstValue = CDbl(navigator.Evaluate(StringResources.SiteQueryStart() & url.ToLower() & StringResources.SiteValueQueryEnd())).ToString() & StringResources.UnitSuffix()
                        lastValue = CDbl(navigator.Evaluate(StringResources.SiteQueryStart() & url.ToLower() & StringResources.SiteValueQueryEnd())).ToString() & StringResources.UnitSuffix()
                    Else
                        summaryNode = mSummaryDocument.SelectSingleNode(StringResources.NodeQueryStart() & url & StringResources.NodeQueryEnd())
                        If summaryNode IsNot Nothing Then
                            size = CDbl(summaryNode.Attributes(StringResources.SizeAttribute()).Value)
                            count = CDbl(summaryNode.Attributes(StringResources.CountAttribute()).Value)
                        End If
                    End If
                End If
                ' The decrement runs for both mode 1 and mode 2.
                remaining -= 1L
            ElseIf mode = 0 Then
                firstValue = firstValue & StringResources.NotAvailableText()
                lastValue = lastValue & StringResources.NotAvailableText()
                size = defaultValue
                count = defaultValue
                ' nodeType is cleared before the key test below, so that test compares the cleared
                ' value, not the one the caller passed in.
                nodeType = ""
                remaining -= 1L
                mCurrentKey = CStr(IIf(mNodeIndex = nodeIndex AndAlso nodeType <> StringResources.SiteText(), mCurrentKey, ""))
                If String.IsNullOrEmpty(mCurrentKey) Then
                    mNodeIndex = nodeIndex
                End If
            End If
        End Sub

        ''' <summary>
        ''' Folder counterpart in which the key is cleared for every mode-1 row, so the summary
        ''' lookup runs whenever a summary document is loaded. nodeIndex is accepted but not read.
        ''' </summary>
        Private Sub ReadFolderRecord(ByVal reader As OleDbDataReader, ByVal url As String, ByRef firstValue As String, ByRef lastValue As String, ByRef size As Double, ByRef count As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef nodeIndex As Integer, ByRef nodeType As String, ByVal mode As Integer)
            firstValue = StringResources.EmptyText()
            lastValue = StringResources.EmptyText()
            If reader IsNot Nothing AndAlso remaining > 0L AndAlso mode = 1 Then
                firstValue = CStr(reader(StringResources.FirstDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.FirstTimeColumn()) & StringResources.DateTimeSuffix())
                lastValue = CStr(reader(StringResources.LastDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.LastTimeColumn()) & StringResources.DateTimeSuffix())
                size = CDbl(IIf(reader(StringResources.SizeColumn()) Is DBNull.Value, 0.0, reader(StringResources.SizeColumn())))
                count = CDbl(IIf(reader(StringResources.CountColumn()) Is DBNull.Value, 0.0, reader(StringResources.CountColumn())))
                mCurrentKey = ""
                If String.IsNullOrEmpty(mCurrentKey) AndAlso mSummaryDocument IsNot Nothing Then
                    Dim summaryNode As XmlNode
                    If String.Equals(mRootType, ActivityLogView.Type.Site.ToString()) Then
                        Dim navigator As XPathNavigator = mSummaryDocument.CreateNavigator()
                        ' Under a site root, both totals come from queries built without the url.
                        size = CDbl(navigator.Evaluate(StringResources.SiteSizeQuery()))
                        count = CDbl(navigator.Evaluate(StringResources.SiteCountQuery()))
                    Else
                        summaryNode = mSummaryDocument.SelectSingleNode(StringResources.NodeQueryStart() & url & StringResources.NodeQueryEnd())
                        If summaryNode IsNot Nothing Then
                            size = CDbl(summaryNode.Attributes(StringResources.SizeAttribute()).Value)
                            count = CDbl(summaryNode.Attributes(StringResources.CountAttribute()).Value)
                        End If
                    End If
                End If
                remaining -= 1L
            ElseIf mode = 0 Then
                ' Mode 0 here leaves remaining unchanged, unlike the page readers, and clears
                ' nodeType.
                firstValue = firstValue & StringResources.NotAvailableText()
                lastValue = lastValue & StringResources.NotAvailableText()
                size = defaultValue
                count = defaultValue
                nodeType = ""
            End If
        End Sub

        ''' <summary>
        ''' Reads the current row without a url or remaining check, then always advances the reader,
        ''' so each call handles one row. The reader must not be Nothing, because Read is called in
        ''' every mode.
        ''' </summary>
        Private Sub ReadNodeRecord(ByVal reader As OleDbDataReader, ByVal url As String, ByRef firstValue As String, ByRef lastValue As String, ByRef size As Double, ByRef count As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef itemType As String, ByRef nodeType As String, ByVal mode As Integer)
            firstValue = StringResources.EmptyText()
            lastValue = StringResources.EmptyText()
            Dim summaryNode As XmlNode
            If reader IsNot Nothing AndAlso mode = 1 Then
                firstValue = CStr(reader(StringResources.FirstDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.FirstTimeColumn()) & StringResources.DateTimeSuffix())
                lastValue = CStr(reader(StringResources.LastDateColumn()) & StringResources.DateTimeSeparator() & reader(StringResources.LastTimeColumn()) & StringResources.DateTimeSuffix())
                size = CDbl(IIf(reader(StringResources.SizeColumn()) Is DBNull.Value, 0.0, reader(StringResources.SizeColumn())))
                count = CDbl(IIf(reader(StringResources.CountColumn()) Is DBNull.Value, 0.0, reader(StringResources.CountColumn())))
                mCurrentKey = CStr(IIf(reader(StringResources.TypeColumn()) Is DBNull.Value Or mRootType = ActivityLogView.Type.Site.ToString(), mCurrentKey, ""))
                itemType = CStr(IIf(reader(StringResources.TypeColumn()) Is DBNull.Value, ActivityLogView.Type.Folder.ToString(), itemType))
                If String.IsNullOrEmpty(mRootType) Then
                    mRootType = CStr(IIf(reader(StringResources.TypeColumn()) IsNot DBNull.Value AndAlso reader(StringResources.TypeColumn()) = ActivityLogView.Type.Site.ToString(), StringResources.SiteText(), ""))
                    mRootUrl = url
                ElseIf String.Equals(itemType, ActivityLogView.Type.Site.ToString()) Then
                    Dim separatorIndex As Object = url.LastIndexOf("/"c)
                    If String.Equals(mRootUrl, url.Substring(0, CInt(separatorIndex))) Then
                        nodeType = ActivityLogView.Type.SubSite.ToString()
                    End If
                End If
                If String.IsNullOrEmpty(mCurrentKey) Then
                    mNodeIndex += 1
                    If mSummaryDocument IsNot Nothing Then
                        If String.Equals(mRootType, ActivityLogView.Type.Site.ToString()) Then
                            Dim navigator As XPathNavigator = mSummaryDocument.CreateNavigator()
                            ' Unlike ReadPageRecord, the site size query here does not include the
                            ' url.
                            size = CDbl(navigator.Evaluate(StringResources.SiteSizeQuery()))
                            count = CDbl(navigator.Evaluate(StringResources.SiteCountQuery()))
                        Else
                            summaryNode = mSummaryDocument.SelectSingleNode(StringResources.NodeQueryStart() & url & StringResources.NodeQueryEnd())
                            If summaryNode IsNot Nothing Then
                                size = CDbl(summaryNode.Attributes(StringResources.SizeAttribute()).Value)
                                count = CDbl(summaryNode.Attributes(StringResources.CountAttribute()).Value)
                            End If
                        End If
                    End If
                End If
                ' With read-ahead, the decrement happens here and only for mode-1 rows. Without
                ' it, the decrement after Read runs on every call, whatever the mode.
                If mReadAhead Then
                    remaining -= 1L
                End If
            ElseIf mode = 0 Then
                firstValue = firstValue & StringResources.NotAvailableText()
                lastValue = lastValue & StringResources.NotAvailableText()
                size = defaultValue
                count = defaultValue
            End If
            ' The reader advances after the values are taken, so the next call sees the following
            ' row. The Boolean result of Read is ignored, and remaining is the only count returned
            ' to the caller.
            reader.Read()
            If Not mReadAhead Then
                remaining -= 1L
            End If
        End Sub

        ''' <summary>
        ''' Closes a node by appending a sub node and then ending it. The four include flags are
        ''' accepted but not consulted in the body.
        ''' </summary>
        Private Sub FinishNodeWithSubNode(ByVal writer As NodeWriter, Optional ByVal includeFirst As Boolean = True, Optional ByVal includeLast As Boolean = True, Optional ByVal includeSize As Boolean = True, Optional ByVal includeCount As Boolean = True)
            writer.AddSubNode()
            writer.OnEnd()
        End Sub

#End Region

    End Class

End Namespace
