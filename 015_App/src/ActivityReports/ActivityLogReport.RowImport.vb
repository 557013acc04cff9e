' Fills one report row's title, location and two coordinates from the current OleDb data row, then
' may override the coordinates from the XML document the class holds. The four import variants
' share class state (currentPath, currentLevel, currentSite, parentPath, xmlDocument) and hand
' values back through ByRef parameters. The mode argument selects the path: mode 1 reads the row,
' mode 0 fills defaults, and ImportRowCounted also treats mode 2 as a forced read. Each consumed
' row lowers the caller's remaining counter. ProcessNode ends a node on the report writer.
Imports App.Export.Forms

Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase


    Private Sub ImportRow(reader As OleDb.OleDbDataReader, ByVal url As String, ByRef title As String, ByRef location As String, ByRef x As Double, _
                    ByRef y As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef itemType As String, ByRef nodeType As String, _
                    ByVal mode As Integer)
        ' The outputs are reset first, so mode 0 appends its suffix to this reset value and not to
        ' text from the previous call.
        title = ReportStrings.cza()
        location = ReportStrings.cza()
        Dim originalUrl As String = url.ToString()
        ' The trailing slash is removed before comparing with the row's URL column, so "a/b/"
        ' matches a stored "a/b". The comparison is exact and culture-invariant.
        url = originalUrl.TrimEnd("/")

        ' A row is read only when a reader exists, rows remain, mode is 1 and the trimmed URL
        ' equals the row's URL column. Otherwise mode 0 fills defaults, and any other mode leaves
        ' the reset outputs untouched.
        If (Not (reader Is Nothing) AndAlso (remaining > 0) AndAlso (String.Equals(url, reader(ReportStrings.Η()), StringComparison.InvariantCulture) AndAlso mode = 1)) Then
            ' Get values
            title = reader(ReportStrings.czb()) & ReportStrings.czc() _
                & reader(ReportStrings.czd()) & ReportStrings.cze()
            location = reader(ReportStrings.czf()) & ReportStrings.czc() _
                & reader(ReportStrings.czg()) & ReportStrings.cze()
            ' Null coordinate columns become 0.0. These values stand unless the XML lookup below
            ' replaces them.
            x = IIf(reader(ReportStrings.Γ()) Is DBNull.Value, 0.0, reader(ReportStrings.Γ()))
            y = IIf(reader(ReportStrings.Ε()) Is DBNull.Value, 0.0, reader(ReportStrings.Ε()))

            ' currentPath is kept when the row has no type value or the current site is marked as
            ' Site. Otherwise it is cleared, and the cleared path triggers the level increment and
            ' XML lookup below.
            currentPath = IIf(reader(ReportStrings.cyk()) Is DBNull.Value Or currentSite = ActivityLogReport.Type.Site.ToString(), currentPath, "")
            ' A row with no type value is treated as a folder. Otherwise the caller's itemType is
            ' left as it was.
            itemType = IIf(reader(ReportStrings.cyk()) Is DBNull.Value, ActivityLogReport.Type.Folder.ToString(), itemType)
            ' The first call, where currentSite is still empty, records the site marker and
            ' remembers this URL as parentPath for later subsite checks.
            If (String.IsNullOrEmpty(currentSite)) Then
                currentSite = IIf(Not reader(ReportStrings.cyk()) Is DBNull.Value AndAlso reader(ReportStrings.cyk()) = ActivityLogReport.Type.Site.ToString(), ReportStrings.cvm(), "")
                parentPath = url
            ElseIf (String.Equals(itemType, ActivityLogReport.Type.Site.ToString())) Then
                ' The URL must contain a slash at this point, because a LastIndexOf result of -1
                ' would make Substring throw. For "a/b/c" the parent prefix is "a/b".
                Dim separatorIndex = url.LastIndexOf("/"c)

                ' A Site item whose parent prefix equals the remembered parentPath is reported as
                ' a SubSite.
                If (String.Equals(parentPath, url.Substring(0, separatorIndex))) Then
                    nodeType = ActivityLogReport.Type.SubSite.ToString()
                End If
            End If

            If (String.IsNullOrEmpty(currentPath)) Then
                ' currentLevel counts how many times the path was reset.
                currentLevel += 1

                If (Not xmlDocument Is Nothing) Then
                    If (String.Equals(currentSite, ActivityLogReport.Type.Site.ToString())) Then
                        Dim navigator As System.Xml.XPath.XPathNavigator = xmlDocument.CreateNavigator()
                        ' XPath results come back as objects and are converted to Double when
                        ' assigned. The URL is lowercased here but not in the SelectSingleNode
                        ' branch.
                        x = navigator.Evaluate(String.Concat(ReportStrings.czo(), url.ToLower(), ReportStrings.czp()))
                        y = navigator.Evaluate(ReportStrings.czi())
                    Else
                        Dim node As System.Xml.XmlNode = xmlDocument.SelectSingleNode(ReportStrings.czj() + url + ReportStrings.czk())

                        ' If no XML node matches, the coordinates read from the database row are
                        ' kept.
                        If (Not node Is Nothing) Then
                            x = node.Attributes(ReportStrings.czl()).Value
                            y = node.Attributes(ReportStrings.czm()).Value
                        End If
                    End If
                End If
            End If

            ' The row is counted as consumed only after all outputs are set.
            remaining -= 1
        ElseIf (mode = 0) Then
            title += ReportStrings.czn()
            location += ReportStrings.czn()
            x = defaultValue
            y = defaultValue

            If (remaining > 0) Then
                ' In mode 0 the type column is read only while rows remain, so an exhausted reader
                ' is not touched.
                currentPath = IIf(reader(ReportStrings.cyk()) Is DBNull.Value Or currentSite = ActivityLogReport.Type.Site.ToString(), currentPath, "")
            End If

            remaining -= 1
        End If
    End Sub

    Private Sub ImportRowCounted(reader As OleDb.OleDbDataReader, ByVal url As String, ByRef title As String, ByRef location As String, ByRef x As Double, _
                    ByRef y As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef level As Integer, ByRef nodeType As String, _
                    ByVal mode As Integer)
        title = ReportStrings.cza()
        location = ReportStrings.cza()
        ' isNormal mirrors the read condition of ImportRow without the URL match. Mode 2 bypasses
        ' it entirely, so the caller must supply a reader that is positioned on a row.
        Dim isNormal As Boolean = Not reader Is Nothing AndAlso remaining > 0 AndAlso mode = 1

        If (isNormal Or mode = 2) Then
            ' Get values
            title = reader(ReportStrings.czb()) & ReportStrings.czc() _
                & reader(ReportStrings.czd()) & ReportStrings.cze()
            location = reader(ReportStrings.czf()) & ReportStrings.czc() _
                & reader(ReportStrings.czg()) & ReportStrings.cze()
            x = IIf(reader(ReportStrings.Γ()) Is DBNull.Value, 0.0, reader(ReportStrings.Γ()))
            y = IIf(reader(ReportStrings.Ε()) Is DBNull.Value, 0.0, reader(ReportStrings.Ε()))

            ' The path survives only while the caller's level equals currentLevel and the node is
            ' not of the cvm kind. A level change or a cvm node forces a fresh XML lookup.
            currentPath = IIf(currentLevel = level AndAlso nodeType <> ReportStrings.cvm(), currentPath, "")

            If (String.IsNullOrEmpty(currentPath)) Then
                ' After a reset, currentLevel is set to the caller's level rather than
                ' incremented, so a later call at the same level keeps the path.
                currentLevel = level
            End If

            If (String.IsNullOrEmpty(currentPath) AndAlso Not xmlDocument Is Nothing) Then
                If (String.Equals(nodeType, ReportStrings.cvm())) Then
                    Dim navigator As System.Xml.XPath.XPathNavigator = xmlDocument.CreateNavigator()
                    x = navigator.Evaluate(String.Concat(ReportStrings.czo(), url.ToLower(), ReportStrings.czp()))
                    y = navigator.Evaluate(String.Concat(ReportStrings.czo(), url.ToLower(), ReportStrings.czq()))
                    ' For cvm nodes, title and location are replaced by the same evaluated number
                    ' plus a suffix, which discards the text read from the row.
                    title = CDbl(navigator.Evaluate(String.Concat(ReportStrings.czo(), url.ToLower(), ReportStrings.czr()))).ToString() + ReportStrings.ght()
                    location = CDbl(navigator.Evaluate(String.Concat(ReportStrings.czo(), url.ToLower(), ReportStrings.czr()))).ToString() + ReportStrings.ght()
                Else
                    Dim node As System.Xml.XmlNode = xmlDocument.SelectSingleNode(ReportStrings.czj() + url + ReportStrings.czk())

                    If (Not node Is Nothing) Then
                        x = node.Attributes(ReportStrings.czl()).Value
                        y = node.Attributes(ReportStrings.czm()).Value
                    End If
                End If
            End If

            remaining -= 1
        ElseIf (mode = 0) Then
            title += ReportStrings.czn()
            location += ReportStrings.czn()
            x = defaultValue
            y = defaultValue

            ' nodeType is cleared before the level check below, so that check sees the cleared
            ' value rather than the caller's.
            nodeType = ""
            remaining -= 1

            currentPath = IIf(currentLevel = level AndAlso nodeType <> ReportStrings.cvm(), currentPath, "")

            If (String.IsNullOrEmpty(currentPath)) Then
                currentLevel = level
            End If
        End If
    End Sub

    Private Sub ImportRowSimple(reader As OleDb.OleDbDataReader, ByVal url As String, ByRef title As String, ByRef location As String, ByRef x As Double, _
                     ByRef y As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef level As Integer, ByRef nodeType As String, _
                     ByVal mode As Integer)
        title = ReportStrings.cza()
        location = ReportStrings.cza()

        If (Not reader Is Nothing AndAlso remaining > 0 AndAlso mode = 1) Then
            ' Get values
            title = reader(ReportStrings.czb()) & ReportStrings.czc() _
                & reader(ReportStrings.czd()) & ReportStrings.cze()
            location = reader(ReportStrings.czf()) & ReportStrings.czc() _
                & reader(ReportStrings.czg()) & ReportStrings.cze()
            x = IIf(reader(ReportStrings.Γ()) Is DBNull.Value, 0.0, reader(ReportStrings.Γ()))
            y = IIf(reader(ReportStrings.Ε()) Is DBNull.Value, 0.0, reader(ReportStrings.Ε()))

            ' currentPath is always cleared here, so the XML lookup runs on every read whenever a
            ' document is loaded.
            currentPath = ""

            If (String.IsNullOrEmpty(currentPath) AndAlso Not xmlDocument Is Nothing) Then
                If (String.Equals(currentSite, ActivityLogReport.Type.Site.ToString())) Then
                    Dim navigator As System.Xml.XPath.XPathNavigator = xmlDocument.CreateNavigator()
                    ' Unlike the other variants, this Site branch evaluates fixed expressions that
                    ' do not include the URL.
                    x = navigator.Evaluate(ReportStrings.czh())
                    y = navigator.Evaluate(ReportStrings.czi())
                Else
                    Dim node As System.Xml.XmlNode = xmlDocument.SelectSingleNode(ReportStrings.czj() + url + ReportStrings.czk())

                    If (Not node Is Nothing) Then
                        x = node.Attributes(ReportStrings.czl()).Value
                        y = node.Attributes(ReportStrings.czm()).Value
                    End If
                End If
            End If
            remaining -= 1
        ElseIf (mode = 0) Then
            title += ReportStrings.czn()
            location += ReportStrings.czn()
            x = defaultValue
            y = defaultValue
            nodeType = ""
        End If
    End Sub

    Private Sub ImportRowAdvancing(reader As OleDb.OleDbDataReader, ByVal url As String, ByRef title As String, ByRef location As String, ByRef x As Double, _
                    ByRef y As Double, ByVal defaultValue As Double, ByRef remaining As Long, ByRef itemType As String, ByRef nodeType As String, _
                    ByVal mode As Integer)
        title = ReportStrings.cza()
        location = ReportStrings.cza()

        Dim rowUrl As String = CStr(reader(ReportStrings.Η()))
        ' This variant has no remaining or URL-match check, so every mode-1 call reads the current
        ' row.
        If (Not reader Is Nothing AndAlso mode = 1) Then
            ' Get values
            title = reader(ReportStrings.czb()) & ReportStrings.czc() _
                & reader(ReportStrings.czd()) & ReportStrings.cze()
            location = reader(ReportStrings.czf()) & ReportStrings.czc() _
                & reader(ReportStrings.czg()) & ReportStrings.cze()
            x = IIf(reader(ReportStrings.Γ()) Is DBNull.Value, 0.0, reader(ReportStrings.Γ()))
            y = IIf(reader(ReportStrings.Ε()) Is DBNull.Value, 0.0, reader(ReportStrings.Ε()))

            currentPath = IIf(reader(ReportStrings.cyk()) Is DBNull.Value Or currentSite = ActivityLogReport.Type.Site.ToString(), currentPath, "")
            itemType = IIf(reader(ReportStrings.cyk()) Is DBNull.Value, ActivityLogReport.Type.Folder.ToString(), itemType)
            If (String.IsNullOrEmpty(currentSite)) Then
                currentSite = IIf(Not reader(ReportStrings.cyk()) Is DBNull.Value AndAlso reader(ReportStrings.cyk()) = ActivityLogReport.Type.Site.ToString(), ReportStrings.cvm(), "")
                parentPath = url
            ElseIf (String.Equals(itemType, ActivityLogReport.Type.Site.ToString())) Then
                Dim separatorIndex = url.LastIndexOf("/"c)

                If (String.Equals(parentPath, url.Substring(0, separatorIndex))) Then
                    nodeType = ActivityLogReport.Type.SubSite.ToString()
                End If
            End If

            If (String.IsNullOrEmpty(currentPath)) Then
                currentLevel += 1

                If (Not xmlDocument Is Nothing) Then
                    If (String.Equals(currentSite, ActivityLogReport.Type.Site.ToString())) Then
                        Dim navigator As System.Xml.XPath.XPathNavigator = xmlDocument.CreateNavigator()
                        x = navigator.Evaluate(ReportStrings.czh())
                        y = navigator.Evaluate(ReportStrings.czi())
                    Else
                        Dim node As System.Xml.XmlNode = xmlDocument.SelectSingleNode(ReportStrings.czj() + url + ReportStrings.czk())

                        If (Not node Is Nothing) Then
                            x = node.Attributes(ReportStrings.czl()).Value
                            y = node.Attributes(ReportStrings.czm()).Value
                        End If
                    End If
                End If
            End If

            ' decrementAfterRead decides where the counter moves. When it is True, only mode-1
            ' calls decrement. When it is False, every call decrements after Read, whatever the
            ' mode.
            If (decrementAfterRead) Then
                remaining -= 1
            End If
        ElseIf (mode = 0) Then
            title += ReportStrings.czn()
            location += ReportStrings.czn()
            x = defaultValue
            y = defaultValue
        End If

        ' The reader is advanced on every call, so the next call sees the following row and the
        ' caller must not call Read itself.
        reader.Read()
        If (Not decrementAfterRead) Then
            remaining -= 1
        End If
    End Sub

    ''' <summary>
    ''' Adds a sub-node to the writer and then signals its end, in that order.
    ''' </summary>
    Private Overloads Sub ProcessNode(ByVal writer As ActivityLogReport.ReportWriter,
                             Optional ByVal expand As Boolean = True,
                             Optional ByVal showTitle As Boolean = True,
                             Optional ByVal showLocation As Boolean = True,
                             Optional ByVal showPosition As Boolean = True)
        writer.AddSubNode()
        writer.OnEnd()
    End Sub
End Class
End Namespace
