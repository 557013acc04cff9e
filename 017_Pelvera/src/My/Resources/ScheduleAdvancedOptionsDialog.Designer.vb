Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class for ScheduleAdvancedOptionsDialog.resx (each value is its own name).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class ScheduleAdvancedOptionsDialog

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ScheduleAdvancedOptionsDialog", GetType(ScheduleAdvancedOptionsDialog).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DirectorySeparatorChar.
        '''</summary>
        Friend Shared ReadOnly Property DirectorySeparatorChar() As String
            Get
                Return ResourceManager.GetString("DirectorySeparatorChar", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to DurationLessThanStartTime.
        '''</summary>
        Friend Shared ReadOnly Property DurationLessThanStartTime() As String
            Get
                Return ResourceManager.GetString("DurationLessThanStartTime", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to EndTimeCannotBeLessEqualThanStartDate.
        '''</summary>
        Friend Shared ReadOnly Property EndTimeCannotBeLessEqualThanStartDate() As String
            Get
                Return ResourceManager.GetString("EndTimeCannotBeLessEqualThanStartDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InputAllNumericValidate.
        '''</summary>
        Friend Shared ReadOnly Property InputAllNumericValidate() As String
            Get
                Return ResourceManager.GetString("InputAllNumericValidate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to InputValidate.
        '''</summary>
        Friend Shared ReadOnly Property InputValidate() As String
            Get
                Return ResourceManager.GetString("InputValidate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ScheduleAdvancedOptionsDialog.
        '''</summary>
        Friend Shared ReadOnly Property ScheduleAdvancedOptionsDialog() As String
            Get
                Return ResourceManager.GetString("ScheduleAdvancedOptionsDialog", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SenderCompareMember.
        '''</summary>
        Friend Shared ReadOnly Property SenderCompareMember() As String
            Get
                Return ResourceManager.GetString("SenderCompareMember", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SenderTagMember.
        '''</summary>
        Friend Shared ReadOnly Property SenderTagMember() As String
            Get
                Return ResourceManager.GetString("SenderTagMember", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to TagValueMember.
        '''</summary>
        Friend Shared ReadOnly Property TagValueMember() As String
            Get
                Return ResourceManager.GetString("TagValueMember", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Text.
        '''</summary>
        Friend Shared ReadOnly Property Text() As String
            Get
                Return ResourceManager.GetString("Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to chkEndDate.
        '''</summary>
        Friend Shared ReadOnly Property chkEndDate() As String
            Get
                Return ResourceManager.GetString("chkEndDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to chkRepeatTask.
        '''</summary>
        Friend Shared ReadOnly Property chkRepeatTask() As String
            Get
                Return ResourceManager.GetString("chkRepeatTask", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to chkStopTaskIfStillRunning.
        '''</summary>
        Friend Shared ReadOnly Property chkStopTaskIfStillRunning() As String
            Get
                Return ResourceManager.GetString("chkStopTaskIfStillRunning", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmbEvery.
        '''</summary>
        Friend Shared ReadOnly Property cmbEvery() As String
            Get
                Return ResourceManager.GetString("cmbEvery", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmbEverySelectionHour.
        '''</summary>
        Friend Shared ReadOnly Property cmbEverySelectionHour() As String
            Get
                Return ResourceManager.GetString("cmbEverySelectionHour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmbEverySelectionMinute.
        '''</summary>
        Friend Shared ReadOnly Property cmbEverySelectionMinute() As String
            Get
                Return ResourceManager.GetString("cmbEverySelectionMinute", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmdCancel.
        '''</summary>
        Friend Shared ReadOnly Property cmdCancel() As String
            Get
                Return ResourceManager.GetString("cmdCancel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to cmdOK.
        '''</summary>
        Friend Shared ReadOnly Property cmdOK() As String
            Get
                Return ResourceManager.GetString("cmdOK", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to dtpEndDate.
        '''</summary>
        Friend Shared ReadOnly Property dtpEndDate() As String
            Get
                Return ResourceManager.GetString("dtpEndDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to dtpStartDate.
        '''</summary>
        Friend Shared ReadOnly Property dtpStartDate() As String
            Get
                Return ResourceManager.GetString("dtpStartDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to grpRepeatTask.
        '''</summary>
        Friend Shared ReadOnly Property grpRepeatTask() As String
            Get
                Return ResourceManager.GetString("grpRepeatTask", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblDuration.
        '''</summary>
        Friend Shared ReadOnly Property lblDuration() As String
            Get
                Return ResourceManager.GetString("lblDuration", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblEvery.
        '''</summary>
        Friend Shared ReadOnly Property lblEvery() As String
            Get
                Return ResourceManager.GetString("lblEvery", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblHours.
        '''</summary>
        Friend Shared ReadOnly Property lblHours() As String
            Get
                Return ResourceManager.GetString("lblHours", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblMinutes.
        '''</summary>
        Friend Shared ReadOnly Property lblMinutes() As String
            Get
                Return ResourceManager.GetString("lblMinutes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblStartDate.
        '''</summary>
        Friend Shared ReadOnly Property lblStartDate() As String
            Get
                Return ResourceManager.GetString("lblStartDate", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to lblUntil.
        '''</summary>
        Friend Shared ReadOnly Property lblUntil() As String
            Get
                Return ResourceManager.GetString("lblUntil", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudEvery.
        '''</summary>
        Friend Shared ReadOnly Property nudEvery() As String
            Get
                Return ResourceManager.GetString("nudEvery", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudEveryTextDefault.
        '''</summary>
        Friend Shared ReadOnly Property nudEveryTextDefault() As String
            Get
                Return ResourceManager.GetString("nudEveryTextDefault", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudHour.
        '''</summary>
        Friend Shared ReadOnly Property nudHour() As String
            Get
                Return ResourceManager.GetString("nudHour", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudHourTextDefault.
        '''</summary>
        Friend Shared ReadOnly Property nudHourTextDefault() As String
            Get
                Return ResourceManager.GetString("nudHourTextDefault", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudMinute.
        '''</summary>
        Friend Shared ReadOnly Property nudMinute() As String
            Get
                Return ResourceManager.GetString("nudMinute", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to nudMinuteTextDefault.
        '''</summary>
        Friend Shared ReadOnly Property nudMinuteTextDefault() As String
            Get
                Return ResourceManager.GetString("nudMinuteTextDefault", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
