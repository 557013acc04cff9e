' Builds fixed lists of ListView rows, one list per kind of file. Each public function collects a
' fixed sequence of StringTable values in an ArrayList and turns each value into a ListViewItem.
' All rows from one function share a single image index, and the rows come back in the order the
' values were listed. The functions share no state, read no input and can be called in any order,
' and every call builds new items. If anything throws, the function passes the exception message
' to ErrorLog.ActiveErrorLogWriter and returns Nothing instead of an array, so callers must check
' for Nothing before using the result.
Imports Pelvera.Windows.Application.Logging
Imports App


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Class PropertyItemProvider"
    Partial Private Class PropertyItemProvider


#Region "Office Properties"

        ''' <summary>
        ''' Returns sixteen rows with image index 4, built from the sixteen-value list that GetxltX,
        ''' GetxlsM, GetxltM and GetxlsB repeat unchanged; only the image index and log arguments
        ''' differ between them.
        ''' </summary>
        Public Function GetxlsXPropertyItems() As ListViewItem()


            ' The Try covers the StringTable calls as well as the item construction, so a failure
            ' in either ends in the Catch below rather than reaching the caller.
            Try

                ' The ArrayList is filled once and read only by index; its Count alone decides how
                ' large the result array is.
                Dim wrkArray As New ArrayList()
                ' The order of this array literal is the row order of the result: the value at
                ' position 0 becomes lvi(0).
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aar()})

                ' Visual Basic sizes arrays by upper bound, so Count - 1 gives exactly Count
                ' slots: with 16 values this declares lvi(15), which covers indices 0 through 15.
                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    ' The second argument is an index into the ImageList of whichever ListView
                    ' shows the item, so every row here gets image 4. If an element were Nothing,
                    ' ToString would throw a NullReferenceException, which the Catch turns into a
                    ' log entry and a Nothing result.
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 4)
                Next

                ' New ListViewItem objects are made on every call, which matters because a
                ' ListViewItem can belong to only one ListView at a time.
                Return lvi

            Catch ex As Exception
                ' Only ex.Message reaches the log; the exception type and stack trace are dropped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aas(), StringTable.aat(), ex.Message)
            End Try

            ' Reached only after the Catch has run; the caller receives Nothing, not an empty
            ' array.
            Return Nothing

        End Function


        ''' <summary>
        ''' Same sixteen values as GetxlsXPropertyItems, but the rows use image index 27 and a
        ''' failure is logged with aaw and aax.
        ''' </summary>
        Public Function GetxltXPropertyItems() As ListViewItem()


            Try

                ' Built fresh on each call; no list is cached between calls.
                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aar()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 27)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aaw(), StringTable.aax(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same sixteen values again with image index 32; on failure it logs the same three
        ''' StringTable values as GetxlsXPropertyItems.
        ''' </summary>
        Public Function GetxlsMPropertyItems() As ListViewItem()


            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aar()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 32)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aas(), StringTable.aat(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same sixteen values and the same image index 32 as GetxlsMPropertyItems, so the two
        ''' results differ only in their log arguments, aau and aav, when something fails.
        ''' </summary>
        Public Function GetxltMPropertyItems() As ListViewItem()


            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aar()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 32)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aau(), StringTable.aav(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same sixteen values with image index 33; on failure it logs with aas and aat, like
        ''' GetxlsX and GetxlsM.
        ''' </summary>
        Public Function GetxlsBPropertyItems() As ListViewItem()


            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aar()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 33)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aas(), StringTable.aat(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Returns eighteen rows with image index 2. The list keeps the first fifteen values of the
        ''' sixteen-value list above, then ends with aag, aah and aai in place of aar.
        ''' </summary>
        Public Function GetpptPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aag(), StringTable.aah(), StringTable.aai()})

                ' Eighteen values give lvi(17), so the result has indices 0 through 17.
                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 2)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aap(), StringTable.aaq(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same eighteen values as GetpptPropertyItems, with image index 5 and log arguments aan
        ''' and aao.
        ''' </summary>
        Public Function GetpptxPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aag(), StringTable.aah(), StringTable.aai()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 5)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aan(), StringTable.aao(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same eighteen values, with image index 24; a failure is logged with aal and aam.
        ''' </summary>
        Public Function GetpotxPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aag(), StringTable.aah(), StringTable.aai()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 24)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aal(), StringTable.aam(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same eighteen values, with image index 28; a failure is logged with aaj and aak.
        ''' </summary>
        Public Function GetpotPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), StringTable.pc(), StringTable.pd(), StringTable.aag(), StringTable.aah(), StringTable.aai()})
                ' Sized from the ArrayList just filled, so adding or removing a value above
                ' changes the row count with no other edit.
                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 28)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aaj(), StringTable.aak(), ex.Message)
            End Try

            Return Nothing

        End Function

#End Region


#Region "Image Properties"

        ''' <summary>
        ''' Returns seven rows with image index 12, built from a seven-value list that the Emf, Wmf
        ''' and Ico functions repeat with their own image indices.
        ''' </summary>
        Public Function GetBmpPropertyItems() As ListViewItem()

            Try


                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.mw(), StringTable.mx(), StringTable.my(), StringTable.mz(), StringTable.zx(), StringTable.px(), StringTable.na()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    ' Each of the seven rows gets image 12; a ListViewItem made this way carries
                    ' no subitems, only its text.
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 12)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aae(), StringTable.aaf(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same seven values as GetBmpPropertyItems, with image index 13 and log arguments aac and
        ''' aad.
        ''' </summary>
        Public Function GetEmfPropertyItems() As ListViewItem()

            Try


                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.mw(), StringTable.mx(), StringTable.my(), StringTable.mz(), StringTable.zx(), StringTable.px(), StringTable.na()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 13)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aac(), StringTable.aad(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same seven values, with image index 14; a failure is logged with aaa and aab.
        ''' </summary>
        Public Function GetWmfPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.mw(), StringTable.mx(), StringTable.my(), StringTable.mz(), StringTable.zx(), StringTable.px(), StringTable.na()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 14)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aaa(), StringTable.aab(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Same seven values, with image index 15; a failure is logged with zy and zz.
        ''' </summary>
        Public Function GetIcoPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.mw(), StringTable.mx(), StringTable.my(), StringTable.mz(), StringTable.zx(), StringTable.px(), StringTable.na()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 15)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.zy(), StringTable.zz(), ex.Message)
            End Try

            Return Nothing

        End Function


        ''' <summary>
        ''' Returns nine rows with image index 17. The list opens with lv, lw and lu, three values
        ''' the Office lists also use, here in a different order, followed by six values none of the
        ''' other lists use.
        ''' </summary>
        Public Function GetWmaPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                ' Position in this literal is position in the result, so lv becomes row 0 here,
                ' while in the Office lists lu comes first.
                wrkArray.AddRange(New String() {StringTable.lv(), StringTable.lw(), StringTable.lu(), StringTable.pi(), StringTable.qi(), StringTable.pj(), StringTable.xm(), StringTable.pk(), StringTable.aff()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 17)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.zv(), StringTable.zw(), ex.Message)
            End Try

            Return Nothing

        End Function

#End Region


#Region "Archive Properties "

        ''' <summary>
        ''' Returns seven rows with image index 37, built from zm through zs; a failure is logged
        ''' with zt and zu.
        ''' </summary>
        Public Function GetZipPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.zm(), StringTable.zn(), StringTable.zo(), StringTable.zp(), StringTable.zq(), StringTable.zr(), StringTable.zs()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    ' Every row shares image 37; the text of each row is the string value placed
                    ' at the same position in the ArrayList.
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 37)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.zt(), StringTable.zu(), ex.Message)
            End Try

            Return Nothing

        End Function
#End Region

#Region "Documents"


        ''' <summary>
        ''' Uses the same seven values and the same log arguments as GetZipPropertyItems, so the two
        ''' results differ only in their image index, 38 here.
        ''' </summary>
        Public Function GetXpsPropertyItems() As ListViewItem()

            Try

                Dim wrkArray As New ArrayList()
                wrkArray.AddRange(New String() {StringTable.zm(), StringTable.zn(), StringTable.zo(), StringTable.zp(), StringTable.zq(), StringTable.zr(), StringTable.zs()})

                Dim lvi(wrkArray.Count - 1) As ListViewItem

                For l As Integer = 0 To wrkArray.Count - 1
                    lvi(l) = New ListViewItem(wrkArray(l).ToString(), 38)
                Next

                Return lvi

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.zt(), StringTable.zu(), ex.Message)
            End Try

            ' As in every function here, a caller that gets Nothing has no result it can show, and
            ' the only record of the cause is the log entry written above.
            Return Nothing

        End Function

#End Region

    End Class

#End Region


End Class
