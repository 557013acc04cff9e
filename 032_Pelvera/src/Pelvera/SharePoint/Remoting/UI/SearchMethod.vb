Namespace Pelvera.SharePoint.Remoting.UI

	''' <summary>
	''' The explicit values fix the numbers if the choice is stored or compared as an integer.
	''' </summary>
	Public Enum SearchMethod
		Regular = 0
		FAST = 1
	End Enum

End Namespace
