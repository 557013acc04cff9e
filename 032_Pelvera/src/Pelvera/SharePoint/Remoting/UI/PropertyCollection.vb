' Holds one search property condition for XmlSerializer: three string attributes and one
' PropertyInfo child element.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("PropertyCollection")> _
	Public Class PropertyCollection
		Public Sub New()
			Me.locgicalOpertor = ""
            Me.propertyInfo = Nothing
            Me.value = ""
			Me.operatorName = ""
		End Sub

        ''' <summary>
        ''' Argument name goes into locgicalOpertor, uservalue into value and opera into
        ''' operatorName.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal info As PropertyInfo, ByVal uservalue As String, ByVal opera As String)
			Me.locgicalOpertor = name
            Me.propertyInfo = info
            Me.value = uservalue
			Me.operatorName = opera
		End Sub
        <XmlAttribute()> _
        Public locgicalOpertor As String
        ''' <summary>
        ''' The parameterless constructor leaves this Nothing, so no element is written unless it is
        ''' set.
        ''' </summary>
        <XmlElement()> _
         Public propertyInfo As PropertyInfo
        <XmlAttribute()> _
        Public value As String
        <XmlAttribute()> _
        Public operatorName As String
	End Class
End Namespace
