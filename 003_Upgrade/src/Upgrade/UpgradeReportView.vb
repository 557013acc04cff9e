' Takes an options object at construction and, when Load runs, binds the report grid to the result
' table that object holds. Fixed navigation flags decide the wizard buttons: Next and
' validate-on-back always return False, while Cancel, Finish and Back read fields that start True.
' Load keeps Finish on after a failed binding and logs the error instead of raising it.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Upgrade
    ''' <summary>
    ''' Wizard page that shows the per-task results left by the upgrade page.
    ''' </summary>
    Class UpgradeReportView
        Implements IWizardViewTransition

#Region "Member Variable"
        ''' <summary>
        ''' Load reads this object's result table when it runs, not at construction, so the grid
        ''' shows whatever table the object holds at that moment.
        ''' </summary>
        Dim mobjOptions As Options.AppOptions
        Dim mobjCallback As Callbacks.ICallbackHandler
        ''' <summary>
        ''' These three start True and are read by the matching Supports properties; only
        ''' mblnSupportsFinish is ever reassigned, in Load.
        ''' </summary>
        Dim mblnSupportsCancel As Boolean = True
        Dim mblnSupportsFinish As Boolean = True
        Dim mblnSupportsBack As Boolean = True
        Dim mstrPath(), mstrTemplatePath, mstrDestinationName, mstrTemplateName As String
        Dim mblnProcessing As Boolean

#End Region

#Region "Constructors"

        Friend Sub New(ByVal pstrTitle As String, ByVal pvarArrPropertiesData As Options.AppOptions, ByVal pvarPDKData As Callbacks.ICallbackHandler)
            MyBase.New(pstrTitle)
            mobjOptions = pvarArrPropertiesData
            mobjCallback = pvarPDKData
            InitializeComponent()
        End Sub

#End Region

#Region "Interface Implementation"

        Public ReadOnly Property SupportsCancel As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
            Get
                Return mblnSupportsCancel
            End Get
        End Property

        Public ReadOnly Property SupportsFinish As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
            Get
                Return mblnSupportsFinish
            End Get
        End Property

        Public ReadOnly Property SupportsBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
            Get
                Return mblnSupportsBack
            End Get
        End Property

        ''' <summary>
        ''' Next is always off, so from this page the wizard can only finish, go back or cancel, as
        ''' the other flags allow.
        ''' </summary>
        Public ReadOnly Property SupportsNext As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Binds the grid to the table the upgrade page stored; if no upgrade has stored one, the
        ''' grid stays empty.
        ''' </summary>
        Public Overrides Sub Load()
            Try
                ' An exception from binding is caught and only its message is written to the error
                ' log, so Load itself does not throw.
                ReportGrid.DataSource = mobjOptions._resultTable
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.DocKITWindow,
                My.Resources.ToCommonInfo, ex.Message)
            Finally
                ' Finish is enabled even when binding fails, so the wizard can still be closed.
                mblnSupportsFinish = True
            End Try

        End Sub

    End Class
End Namespace
