' What the task settings page (Wizard/Pages/TaskSettingsPage) reads and that no file holds: its constants and resource
' tables (placeholders, as string tables are written here: each member returns its own name) – the schedule kinds it
' compares with its combo's texts (the combo's items are hidden strings), the weekday names and separator of the weekly
' schedule it writes, the time/date formats of a one-time start, the categories file's element names, the runner's
' file name for the schedule's action, and its log texts. In the page's namespace: a bare "Constants" there is the
' page's own (no other file of the namespace reads Microsoft.VisualBasic's).
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Friend NotInheritable Class Constants
        Public Const DoubleQuotes As String = NameOf(DoubleQuotes)
        Public Const TaskRunnerEXE As String = NameOf(TaskRunnerEXE)
        Public Const ScheduledDailyForm As String = NameOf(ScheduledDailyForm)
        Public Const ScheduledWeekForm As String = NameOf(ScheduledWeekForm)
        Public Const ScheduledMonthForm As String = NameOf(ScheduledMonthForm)
        Public Const ScheduledOnceForm As String = NameOf(ScheduledOnceForm)
        Public Const ScheduledLogonForm As String = NameOf(ScheduledLogonForm)
        Public Const ScheduledStartupForm As String = NameOf(ScheduledStartupForm)
        Public Const ScheduledIdleForm As String = NameOf(ScheduledIdleForm)
        Public Const UserNamePasswordToolTip As String = NameOf(UserNamePasswordToolTip)
    End Class

    Friend NotInheritable Class ComConstants
        Public Const Sunday As String = NameOf(Sunday)
        Public Const Monday As String = NameOf(Monday)
        Public Const Tuesday As String = NameOf(Tuesday)
        Public Const Wednesday As String = NameOf(Wednesday)
        Public Const Thursday As String = NameOf(Thursday)
        Public Const Friday As String = NameOf(Friday)
        Public Const Saturday As String = NameOf(Saturday)
        Public Const VerticalBar As String = NameOf(VerticalBar)
        Public Const TimeStrings As String = NameOf(TimeStrings)
        Public Const StartDatevalues As String = NameOf(StartDatevalues)
        Public Const CustomLongDateFormat As String = NameOf(CustomLongDateFormat)
        Public Const Categories As String = NameOf(Categories)
        Public Const CategoryNode As String = NameOf(CategoryNode)
        Public Const TaskNode As String = NameOf(TaskNode)
        Public Const NameAttribute As String = NameOf(NameAttribute)
    End Class

    Friend NotInheritable Class engResources
        Public Const co As String = NameOf(co)
        Public Const scheduledFileProc As String = NameOf(scheduledFileProc)
        Public Const scheduledTask As String = NameOf(scheduledTask)
        Public Const timerReportExport As String = NameOf(timerReportExport)
        Public Const userDoman As String = NameOf(userDoman)
        Public Const userName As String = NameOf(userName)
        Public Const valueSeperator As String = NameOf(valueSeperator)
    End Class

    Friend NotInheritable Class PelveraContent
        Public Const Title As String = NameOf(Title)
    End Class

    Friend Module TaskSettingsPageTexts
        Public Const FileNotExistsMessage As String = NameOf(FileNotExistsMessage)
        Public Const GroupNsertMessage As String = NameOf(GroupNsertMessage)
        Public Const StartTimeMessage As String = NameOf(StartTimeMessage)
        Public Const StartUpMessage As String = NameOf(StartUpMessage)
    End Module

End Namespace
