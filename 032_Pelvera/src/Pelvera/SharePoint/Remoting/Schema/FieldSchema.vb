' Field schemas sent to and read from the Lists web service (UpdateList newFields/updateFields);
' written from SPField and SPFieldCollection, in the style of ListSchema.vb.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.Schema

    <XmlType("Field")>
    Public Class FieldCreateSchema

        <XmlAttribute()>
        Public Type As String
        <XmlAttribute()>
        Public Group As String
        <XmlAttribute()>
        Public DisplayName As String
        <XmlAttribute()>
        Public FromBaseType As Boolean
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public Name As String
        <XmlArray("CHOICES")>
        <XmlArrayItem("CHOICE")>
        Public Choices As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal type As String, ByVal group As String, ByVal displayName As String, ByVal fromBaseType As Boolean, ByVal description As String)
            Me.Type = type
            Me.Group = group
            Me.DisplayName = displayName
            Me.FromBaseType = fromBaseType
            Me.Description = description
        End Sub

    End Class

    <XmlType("Field")>
    Public Class FieldUpdateSchema
        Inherits FieldCreateSchema

        Public Sub New()
        End Sub

    End Class

    Public Class FieldMethodSchema

        <XmlAttribute()>
        Public ID As Integer
        <XmlElement()>
        Public ErrorCode As String
        <XmlElement()>
        Public Field As FieldCreateSchema

        Public Sub New()
        End Sub

    End Class

    Public Class FieldCreateMethodSchema

        <XmlAttribute()>
        Public ID As Integer
        <XmlElement("Field")>
        Public Field As FieldCreateSchema

        Public Sub New()
        End Sub

        Friend Sub New(ByVal id As Integer, ByVal field As FieldCreateSchema)
            Me.ID = id
            Me.Field = field
        End Sub

    End Class

    Public Class FieldUpdateMethodSchema

        <XmlAttribute()>
        Public ID As Integer
        <XmlElement("Field")>
        Public Field As FieldUpdateSchema

        Public Sub New()
        End Sub

        Friend Sub New(ByVal id As Integer, ByVal field As FieldUpdateSchema)
            Me.ID = id
            Me.Field = field
        End Sub

    End Class

    <Serializable()>
    Public Class FieldUpdateMethodDescriptor

        <XmlArray("Fields")>
        <XmlArrayItem("Method")>
        Public Methods As List(Of FieldUpdateMethodSchema)

        Public Sub New()
            Methods = New List(Of FieldUpdateMethodSchema)
        End Sub

    End Class

End Namespace
