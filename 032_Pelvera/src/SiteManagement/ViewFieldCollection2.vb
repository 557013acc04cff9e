Imports SiteManagement.Resources2

Namespace SiteManagement

''' <summary>
''' Represents a collection of <see cref="FieldDefinition"/> instances.
''' </summary>
Public Class ViewFieldCollection2
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' The view this collection belongs to; AddFieldByName looks names up through the list of this
    ''' view.
    ''' </summary>
    Private ownerView As ListView2

    ''
    '' Construction
    ''

#Region " Construction "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="ViewFieldCollection2"/> class
    ''' </summary>
    ''' <param name="view">The owner view.</param>
    Friend Sub New(ByVal view As ListView2)
        Me.ownerView = view
    End Sub

#End Region
    ''
    '' Adding and removing view fields
    ''

#Region " Adding And Removing View Fields "

    ''' <summary>
    ''' Adds a <see cref="FieldDefinition"/> to the list
    ''' </summary>
    ''' <param name="field">The <see cref="FieldDefinition"/> to be added.</param>
    Public Sub AddField(ByVal field As FieldDefinition)
        ' There is no duplicate check, so the same field can be added more than once, and name
        ' lookups then find only the first entry.
        InnerList.Add(field)
    End Sub

    ''' <summary>
    ''' Adds a <see cref="FieldDefinition"/> by name to the list
    ''' </summary>
    ''' <param name="fieldName">Name of the <see cref="FieldDefinition"/> to be added.</param>
    Public Sub AddFieldByName(ByVal fieldName As String)

        'View fieldcollection can be added or removed by  name i'e internal name or display name
        'but view fieldcollection object stores only the internal name so if the fieldname is displayname we will convert to internal name.
        'if the field name is "Title" we will convert to internal name "LinkTitle"
        If String.Equals(fieldName, MessageStrings.TitleFieldName(), StringComparison.InvariantCultureIgnoreCase) AndAlso CInt(Me.ParentView.List.Context.Connection.SharePointMode) < 1 Then
            ' This runs only when SharePointMode is below 1; in other modes "Title" is looked up
            ' as given.
            fieldName = MessageStrings.LinkTitleFieldName()
        End If

        Dim existingField As FieldDefinition

        ' The name is looked up in the fields of the parent view's list. A name the list does not
        ' know adds nothing and raises no error.
        existingField = Me.ParentView.List.Fields(fieldName)

        If Not existingField Is Nothing Then
            Me.InnerList.Add(existingField.Clone)
        End If

    End Sub

    ''' <summary>
    ''' Removes a <see cref="FieldDefinition"/> from the list
    ''' </summary>
    ''' <param name="field">The <see cref="FieldDefinition"/> to be removed.</param>
    Public Sub Remove(ByVal field As FieldDefinition)
        InnerList.Remove(field)
    End Sub

    ''' <summary>
    ''' Removes a <see cref="FieldDefinition"/> by name from the list
    ''' </summary>
    ''' <param name="fieldName">Name of the <see cref="FieldDefinition"/> to be removed.</param>
    Public Sub Remove(ByVal fieldName As String)
        Dim field As FieldDefinition = Nothing

        For Each existingField As FieldDefinition In InnerList
            ' Name matching here is case-sensitive and culture-sensitive, unlike the
            ' case-insensitive Title check in AddFieldByName. Only the first match is removed.
            If String.Compare(existingField.Name, fieldName) = 0 Then
                field = existingField
                Exit For
            End If
        Next

        ' With no match this passes Nothing, which ArrayList.Remove ignores unless a Nothing entry
        ' was added.
        Remove(field)
    End Sub

    ''' <summary>
    ''' Removes all <see cref="FieldDefinition"/> instances from the list.
    ''' </summary>
    Public Sub ClearFields()
        InnerList.Clear()
    End Sub

#End Region
    ''
    '' Properties
    ''

#Region " Properties "

    ''' <summary>
    ''' Gets the <see cref="ListView2"/> this collection belongs to.
    ''' </summary>
    ''' <value>The <see cref="ListView2"/> this collection belongs to.</value>
    Public ReadOnly Property ParentView() As ListView2
        Get
            Return Me.ownerView
        End Get
    End Property

    ''' <summary>
    ''' Gets the <see cref="FieldDefinition"/> located at the
    ''' specified index within the list.
    ''' </summary>
    ''' <value>The <see cref="FieldDefinition"/> instance.</value>
    ''' <param name="index">The index of the item within the 
    ''' collection.</param>
    ''' <returns>A <see cref="FieldDefinition"/> instance.</returns>
    Default Public ReadOnly Property Item(ByVal index As Integer) As FieldDefinition
        Get
            Return InnerList(index)
        End Get
    End Property

    ''' <summary>
    ''' Gets the <see cref="FieldDefinition"/> with the specified name 
    ''' within the list.
    ''' </summary>
    ''' <param name="name">The name of the <see cref="FieldDefinition"/> 
    ''' to retrieve.</param>
    ''' <value>The <see cref="FieldDefinition"/> instance.</value>
    ''' <returns>A <see cref="FieldDefinition"/> instance.</returns>
    Default Public ReadOnly Property Item(ByVal name As String) As FieldDefinition
        Get
            Dim field As FieldDefinition = Nothing

            For Each existingField As FieldDefinition In Me.InnerList
                ' This uses the same case-sensitive match as Remove and returns the first entry
                ' with that name, or Nothing.
                If String.Compare(existingField.Name, name) = 0 Then
                    field = existingField
                    Exit For
                End If
            Next

            Return field
        End Get
    End Property

#End Region

End Class

End Namespace
