' The class constants of the export wizard's SharePoint views page (ExportWizard\SharePointViewsPage), which no file
' holds: placeholders, each its own name (hidden texts are not decoded); and the designer's components container,
' which its designer half disposes but does not declare.
Namespace ExportWizard

    Partial Friend Class SharePointViewsPage

        Private components As System.ComponentModel.IContainer

        Private Const FormView As String = NameOf(FormView)
        Private Const ExportLeftPanelMsg As String = NameOf(ExportLeftPanelMsg)
        Private Const WIN_NEW_LINE As String = NameOf(WIN_NEW_LINE)
        Private Const BlankString_9228 As String = NameOf(BlankString_9228)
        Private Const LabelView_6182 As String = NameOf(LabelView_6182)
        Private Const LabelWhichView_6182 As String = NameOf(LabelWhichView_6182)
        Private Const LblExisting_91243 As String = NameOf(LblExisting_91243)
        Private Const RadioNoneString_9128 As String = NameOf(RadioNoneString_9128)
        Private Const RadioSelectedView_9128 As String = NameOf(RadioSelectedView_9128)
        Private Const RadioValueAll_917 As String = NameOf(RadioValueAll_917)
        Private Const RadioValueNone_1112 As String = NameOf(RadioValueNone_1112)
        Private Const RadioValueSelected_1292 As String = NameOf(RadioValueSelected_1292)
        Private Const RadioViewAll_917 As String = NameOf(RadioViewAll_917)
        Private Const SelectLibraryErrorMsg_92 As String = NameOf(SelectLibraryErrorMsg_92)
        Private Const TxtSelectMesssg_9128 As String = NameOf(TxtSelectMesssg_9128)
        Private Const TxtSelectedView_9128 As String = NameOf(TxtSelectedView_9128)
        Private Const ViewAlLabelMsg_9182 As String = NameOf(ViewAlLabelMsg_9182)
        Private Const ViewHeading_02_912 As String = NameOf(ViewHeading_02_912)
        Private Const ViewSettingPanel_1212 As String = NameOf(ViewSettingPanel_1212)
        Private Const ViewWhatIsThis_02_912 As String = NameOf(ViewWhatIsThis_02_912)
        Private Const RadioButtonCopySettings1_820 As String = NameOf(RadioButtonCopySettings1_820)
        Private Const RadioButtonCopySettings2_820 As String = NameOf(RadioButtonCopySettings2_820)

        Private NotInheritable Class LogMethodName
            Public Const Save As String = NameOf(Save)
        End Class

    End Class

End Namespace
