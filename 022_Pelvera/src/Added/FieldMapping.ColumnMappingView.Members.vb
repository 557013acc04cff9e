' What the third version's column mapping page (App/FieldMapping/ColumnMappingView) names and no file holds, written
' from it (compiled with it in 022's chain project): the row's source combo that CreateRow creates (its three sibling
' controls are declared in the page), the source groups' function heading (the group its built twin,
' Wizards/UpdateViews/ColumnMapping, lists functions under; the page stores a function row as "Use Function"), the
' ChoiceItem properties its combos bind to, the title of its message boxes, and the delegate of its Invoke.
Namespace App.FieldMapping

    Partial Public Class ColumnMappingView

        Dim UseFunctionColumnMapping As MappingComboBox

        Private Const msgUserDef As String = "Use Function"

        Private Const ComboValue As String = Pelvera.DMS.Controls.GroupingCombobox.DATAVALUE
        Private Const ComboBoxDisplay As String = Pelvera.DMS.Controls.GroupingCombobox.DataText
        Private Const ComboBoxGroup As String = Pelvera.DMS.Controls.GroupingCombobox.GROUP

        Private ReadOnly Property my_applicationTitle As String
            Get
                Return System.Windows.Forms.Application.ProductName
            End Get
        End Property

        Private Delegate Sub UiInvokeDelegate()

    End Class

End Namespace
