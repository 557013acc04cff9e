' What the item selection page (Wizards/Views/ItemsExportView) and the folder traversal dialog read and no file declares:
' the page's source and destination webs (handed on to Dialogs/SelectItemsDialog.SourceWeb/DestinationWeb, so of the same
' type; SPWebBrowser is 032's SPWeb, see the project's imports) and the traversal dialog's choice under the name the page
' reads (its TraversalOptions property).

Namespace Pelvera.XPlica.UIManagement.Wizards.Views

    Partial Class ItemsExportView
        Private _sourceWeb As SPWebBrowser
        Private _destinationWeb As SPWebBrowser
    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement.Dialogs

    Partial Class TraversalOptions

        Public ReadOnly Property SelectedTraversalOption() As String
            Get
                Return TraversalOptions
            End Get
        End Property

    End Class

End Namespace
