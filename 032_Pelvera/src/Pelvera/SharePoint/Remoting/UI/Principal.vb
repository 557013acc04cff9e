' Pairs an account name with a display name; a default instance holds Nothing for both.
Namespace Pelvera.SharePoint.Remoting.UI
	Public Structure Principal
		Public Sub New(ByVal accountName As String, ByVal displayName As String)
			Me.AccountName = accountName
			Me.DisplayName = displayName
		End Sub

		Public AccountName As String
		Public DisplayName As String
	End Structure

End Namespace
