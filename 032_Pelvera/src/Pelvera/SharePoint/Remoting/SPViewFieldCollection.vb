Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents the collection of columns that are associated with a view on a list, a document library, or survey in a SharePoint sites.
    ''' </summary>
    Public Class SPViewFieldCollection
        Inherits CollectionBase

#Region "Private Variables"
        ''' <summary>
        ''' The owning view. Add(internalName) resolves names through that view's parent list.
        ''' </summary>
        Private ___view As SPView
#End Region

#Region "ctor"

        Friend Sub New(ByVal view As SPView)
            MyBase.New()
            ___view = view
        End Sub

#End Region

#Region "Properties"


        ''' <summary>
        ''' Gets the parent view of the collection.
        ''' </summary>
        ''' <returns>SPView object that contains the collection of SPViewField.</returns>
        Public ReadOnly Property View() As SPView
            Get
                Return ___view
            End Get
        End Property

        ''' <summary>
        ''' Gets an SPField object from the collection using the index value of the field.
        ''' </summary>
        ''' <param name="index">Represents the index of a field within the view collection of fields.</param>
        ''' <remarks>
        ''' <para>This property is commonly used when looping through the elements of the collection. However, you can also use this property to obtain a specific field.
        ''' </para>
        ''' </remarks>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SPField
            Get
                Return CType(InnerList(index), SPField)
            End Get
        End Property

        ''' <summary>
        ''' Returns the SPField object from the view collection based on the supplied value.
        ''' </summary>
        ''' <param name="internalName">String containing the internal name of the field associated with the view the in the collection of fields.</param>
        ''' <returns>SPField which matches the given internal name</returns>
        Default Public ReadOnly Property Item(ByVal internalName As String) As SPField
            Get
                Dim ret As SPField = Nothing
                For Each fld As SPField In InnerList
                    ' The name is compared with a case-sensitive, culture-aware compare, and the
                    ' first match is returned. Nothing is returned when no field matches.
                    If String.Compare(fld.InternalName, internalName) = 0 Then
                        ret = fld
                        Exit For
                    End If
                Next
                Return ret
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Adds a field to the collection of fields associated with this view.
        ''' </summary>
        ''' <param name="field">Represents the field you want to add to the collection.</param>
        ''' <remarks>
        ''' <para>If you add fields to a view collection using this method, no update occurs on the server containing the Web site.</para>
        ''' </remarks>
        Public Sub Add(ByVal field As SPField)
            ' Duplicates are not checked, so the same field can be added twice.
            InnerList.Add(field)
        End Sub

        ''' <summary>
        ''' Adds a field to the collection of fields associated with this view.
        ''' </summary>
        ''' <param name="internalName">String containing the internal name of the field associated with the view the in the collection of fields.</param>
        ''' <remarks>
        ''' <para>If you add fields to a view collection using this method, no update occurs on the server containing the Web site.</para>
        ''' </remarks>
        Public Sub Add(ByVal internalName As String)
            ' The field is taken from the parent list, not from this collection, so the name has
            ' to exist on the list. If the lookup yields Nothing, the Clone call throws.
            Dim retField As SPField = View.ParentList.Fields(internalName)

            InnerList.Add(retField.Clone())
        End Sub


        ''' <summary>
        ''' Deletes a field from the collection using an SPField object.
        ''' </summary>
        ''' <param name="field">An SPField object containing the field required to be deleted.</param>

        Public Sub Delete(ByVal field As SPField)
            ' Removes only the first occurrence. Removing a field that is not in the list does
            ' nothing.
            InnerList.Remove(field)
        End Sub

        ''' <summary>
        ''' Deletes a field from the collection using the internal name.
        ''' </summary>
        ''' <param name="internalName">Represents the internal name of the field in the collection.</param>

        Public Sub Delete(ByVal internalName As String)
            Dim fieldR As SPField = Nothing

            ' With no match, fieldR stays Nothing, and removing Nothing from the inner list has no
            ' effect.
            For Each field As SPField In InnerList
                If (String.Compare(field.InternalName, internalName) = 0) Then
                    fieldR = field
                    Exit For
                End If
            Next

            Delete(fieldR)
        End Sub

        ''' <summary>
        ''' Deletes all the fields from the collection.
        ''' </summary>

        Public Sub DeleteAll()
            ' Clears only the local collection. The view on the server is not changed.
            InnerList.Clear()
        End Sub
#End Region
    End Class


End Namespace
