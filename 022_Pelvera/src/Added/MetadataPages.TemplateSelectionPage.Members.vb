' What the template page of the export-task wizard (App/MetadataPages/TemplateSelectionPage) names and no file holds:
' - the start event of its runner (WizardViews.BackgroundTaskRunner, Added/ScheduleTaskUi.DestinationSite.vb) under the name
'   the page handles;
' - its string table UiStrings (hidden: placeholders, their own names).

Namespace WizardViews

    Partial Public Class BackgroundTaskRunner

        ''' <summary>The named process starts (the template page's name for the start event).</summary>
        Public Event ActionRaised(ByVal sender As Object, ByVal e As TaskEventArgs)

        Private Sub OnActionRaised(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles MyBase.UpdateStatus
            RaiseEvent ActionRaised(sender, New TaskEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub

    End Class

End Namespace

''' <summary>The template page's string table (hidden: placeholders, their own names; the file filter is a working one).</summary>
Friend NotInheritable Class UiStrings
    Private Sub New()
    End Sub
    Public Shared Function [bbl]() As String
        Return NameOf([bbl])
    End Function
    Public Shared Function [bfp]() As String
        Return NameOf([bfp])
    End Function
    Public Shared Function [bfq]() As String
        Return NameOf([bfq])
    End Function
    Public Shared Function [bgb]() As String
        Return NameOf([bgb])
    End Function
    Public Shared Function [bgd]() As String
        Return NameOf([bgd])
    End Function
    Public Shared Function [bgh]() As String
        Return NameOf([bgh])
    End Function
    Public Shared Function [bhv]() As String
        Return NameOf([bhv])
    End Function
    Public Shared Function [bhw]() As String
        Return NameOf([bhw])
    End Function
    Public Shared Function [bhx]() As String
        Return NameOf([bhx])
    End Function
    Public Shared Function [bhy]() As String
        Return NameOf([bhy])
    End Function
    Public Shared Function [bhz]() As String
        Return NameOf([bhz])
    End Function
    Public Shared Function [bia]() As String
        Return NameOf([bia])
    End Function
    Public Shared Function [bib]() As String
        Return NameOf([bib])
    End Function
    Public Shared Function [bic]() As String
        Return NameOf([bic])
    End Function
    Public Shared Function [bid]() As String
        Return NameOf([bid])
    End Function
    Public Shared Function [bie]() As String
        Return NameOf([bie])
    End Function
    Public Shared Function [bif]() As String
        Return NameOf([bif])
    End Function
    Public Shared Function [big]() As String
        Return NameOf([big])
    End Function
    Public Shared Function [bih]() As String
        Return NameOf([bih])
    End Function
    Public Shared Function [bii]() As String
        Return NameOf([bii])
    End Function
    Public Shared Function [bij]() As String
        Return NameOf([bij])
    End Function
    Public Shared Function [bik]() As String
        Return NameOf([bik])
    End Function
    Public Shared Function [bil]() As String
        Return NameOf([bil])
    End Function
    Public Shared Function [bim]() As String
        Return NameOf([bim]) & "|*.*"
    End Function
    Public Shared Function [bin]() As String
        Return NameOf([bin])
    End Function
    Public Shared Function [bio]() As String
        Return NameOf([bio])
    End Function
    Public Shared Function [bip]() As String
        Return NameOf([bip])
    End Function
    Public Shared Function [biq]() As String
        Return NameOf([biq])
    End Function
    Public Shared Function [bir]() As String
        Return NameOf([bir])
    End Function
    Public Shared Function [bis]() As String
        Return NameOf([bis])
    End Function
    Public Shared Function [bit]() As String
        Return NameOf([bit])
    End Function
    Public Shared Function [biu]() As String
        Return NameOf([biu])
    End Function
    Public Shared Function [biv]() As String
        Return NameOf([biv])
    End Function
    Public Shared Function [biw]() As String
        Return NameOf([biw])
    End Function
    Public Shared Function [bix]() As String
        Return NameOf([bix])
    End Function
    Public Shared Function [biy]() As String
        Return NameOf([biy])
    End Function
    Public Shared Function [biz]() As String
        Return NameOf([biz])
    End Function
    Public Shared Function [bja]() As String
        Return NameOf([bja])
    End Function
    Public Shared Function [bjb]() As String
        Return NameOf([bjb])
    End Function
    Public Shared Function [bjc]() As String
        Return NameOf([bjc])
    End Function
    Public Shared Function [bjd]() As String
        Return NameOf([bjd])
    End Function
    Public Shared Function [bje]() As String
        Return NameOf([bje])
    End Function
    Public Shared Function [bjf]() As String
        Return NameOf([bjf])
    End Function
    Public Shared Function [bjg]() As String
        Return NameOf([bjg])
    End Function
    Public Shared Function [bjh]() As String
        Return NameOf([bjh])
    End Function
    Public Shared Function [bji]() As String
        Return NameOf([bji])
    End Function
    Public Shared Function [bjj]() As String
        Return NameOf([bjj])
    End Function
    Public Shared Function [bjk]() As String
        Return NameOf([bjk])
    End Function
    Public Shared Function [bjl]() As String
        Return NameOf([bjl])
    End Function
    Public Shared Function [bjm]() As String
        Return NameOf([bjm])
    End Function
    Public Shared Function [bjn]() As String
        Return NameOf([bjn])
    End Function
    Public Shared Function [bjo]() As String
        Return NameOf([bjo])
    End Function
    Public Shared Function [bjp]() As String
        Return NameOf([bjp])
    End Function
    Public Shared Function [bjq]() As String
        Return NameOf([bjq])
    End Function
    Public Shared Function [bjr]() As String
        Return NameOf([bjr])
    End Function
    Public Shared Function [bjs]() As String
        Return NameOf([bjs])
    End Function
    Public Shared Function [bjt]() As String
        Return NameOf([bjt])
    End Function
    Public Shared Function [bju]() As String
        Return NameOf([bju])
    End Function
    Public Shared Function [bjv]() As String
        Return NameOf([bjv])
    End Function
    Public Shared Function [bjw]() As String
        Return NameOf([bjw])
    End Function
    Public Shared Function [bjx]() As String
        Return NameOf([bjx])
    End Function
    Public Shared Function [bjy]() As String
        Return NameOf([bjy])
    End Function
    Public Shared Function [bjz]() As String
        Return NameOf([bjz])
    End Function
    Public Shared Function [bka]() As String
        Return NameOf([bka])
    End Function
    Public Shared Function [bkb]() As String
        Return NameOf([bkb])
    End Function
    Public Shared Function [bkc]() As String
        Return NameOf([bkc])
    End Function
    Public Shared Function [bkd]() As String
        Return NameOf([bkd])
    End Function
    Public Shared Function [bke]() As String
        Return NameOf([bke])
    End Function
    Public Shared Function [bkf]() As String
        Return NameOf([bkf])
    End Function
    Public Shared Function [bkg]() As String
        Return NameOf([bkg])
    End Function
    Public Shared Function [bkh]() As String
        Return NameOf([bkh])
    End Function
    Public Shared Function [bki]() As String
        Return NameOf([bki])
    End Function
    Public Shared Function [bkj]() As String
        Return NameOf([bkj])
    End Function
    Public Shared Function [bkk]() As String
        Return NameOf([bkk])
    End Function
    Public Shared Function [bkl]() As String
        Return NameOf([bkl])
    End Function
    Public Shared Function [bkm]() As String
        Return NameOf([bkm])
    End Function
    Public Shared Function [bkn]() As String
        Return NameOf([bkn])
    End Function
    Public Shared Function [bko]() As String
        Return NameOf([bko])
    End Function
    Public Shared Function [bkp]() As String
        Return NameOf([bkp])
    End Function
    Public Shared Function [bkq]() As String
        Return NameOf([bkq])
    End Function
    Public Shared Function [bkr]() As String
        Return NameOf([bkr])
    End Function
    Public Shared Function [bks]() As String
        Return NameOf([bks])
    End Function
    Public Shared Function [bkt]() As String
        Return NameOf([bkt])
    End Function
    Public Shared Function [ekg]() As String
        Return NameOf([ekg])
    End Function
    Public Shared Function [Њ]() As String
        Return NameOf([Њ])
    End Function
End Class
