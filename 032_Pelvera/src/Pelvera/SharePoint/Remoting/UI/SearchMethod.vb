Namespace Pelvera.SharePoint.Remoting.UI

	''' <summary>
	''' The explicit values fix the numbers if the choice is stored or compared as an integer.
	''' </summary>
	Public Enum SearchMethod
		Regular = 0
		FAST = 1
		' 015's search rule page names them so.
		ContentSearch = Regular
		FastSearch = FAST
	End Enum

End Namespace
