' Builds the page sequences of four wizard variants and keeps later pages consistent when an
' earlier page changes. Each page set takes a WizardContext in its constructor, then creates and
' adds its pages in Initialize. It keeps fields only for the pages that later calls must reach.
' SetDirty lets the base class record the change first, then marks the pages that depend on the
' changed one. Setting Owner replaces the context and, in three of the sets, copies the context's
' GetVersion value into the FillInFieldPage, so it must come after Initialize has created that
' page.
Imports ReportData
Imports SourceModels
Imports ApplicationHost
Imports App.Credentials
Imports App.Wizard
Imports DataAccess
Imports ActivityExport

Namespace PageSets

Friend Class ContactPageSet
	Inherits PageSetBase
	Implements IContextOwner, ProjectSettings

	''' <summary>
	''' Only stores the context; no page exists until Initialize runs, and the ContextPage and
	''' PermissionsPage built there receive this context.
	''' </summary>
	Public Sub New(ByVal source As WizardContext)
		_context = source
	End Sub

    Public Overrides Sub Initialize()
        _documentSourceTypePage = New MappingPage()
        _gridPage = New GridPage()
        _connectionAccountPage = New ContextPage(_context)
        _serverLibraryPage = New FillInFieldPage(False, False)
        _documentOptionPage = New PermissionsPage(_context)

        ' Each page that SetDirty marks is added after the page whose change marks it:
        ' DatabaseSettingsPage before GridPage and ContextPage, FillInFieldPage before
        ' MappingPage, and ImportMappingPage before PermissionsPage.
        AddPage(New HeaderPage())
        AddPage(New DatabaseSettingsPage())
        AddPage(_gridPage)
        AddPage(_serverLibraryPage)
        AddPage(New ImportMappingPage(_context, False))
        AddPage(_documentOptionPage)
        AddPage(New ExistingFileSettingsPage(_context))
        AddPage(_documentSourceTypePage)
        AddPage(_connectionAccountPage)
        AddPage(New EndPage())

    End Sub

	''' <summary>
	''' TypeOf also matches derived types, so a subclass of these pages triggers the same marking; a
	''' page of any other type is only passed to the base class.
	''' </summary>
	Public Overrides Sub SetDirty(ByVal page As WizardPageBase)
		MyBase.SetDirty(page)
		If TypeOf page Is FillInFieldPage Then
			_documentSourceTypePage.MarkDirty(True)
        ElseIf TypeOf page Is ImportMappingPage Then
			_documentOptionPage.MarkDirty(True)
		ElseIf TypeOf page Is DatabaseSettingsPage Then
			_gridPage.MarkDirty(True)
			_connectionAccountPage.MarkDirty(True)
		End If
	End Sub

    ''' <summary>
    ''' The setter uses DirectCast, so a context that is not a DocumentWithMacro throws
    ''' InvalidCastException, and it writes to _serverLibraryPage, which exists only once Initialize
    ''' has run.
    ''' </summary>
    Public Property Owner As WizardContext Implements IContextOwner.Owner
        Get
            Return _context
        End Get
        Set(ByVal value As WizardContext)
            _context = value
            _serverLibraryPage.DisplayText = DirectCast(_context, DocumentWithMacro).GetVersion()
        End Set
    End Property

    ''' <summary>
    ''' Held only for the ProjectSettings interface; nothing in this class reads or sets it.
    ''' </summary>
    Public Property Pending As DatabaseConnection Implements ProjectSettings.Pending
        Get
            Return _pending
        End Get
        Set(ByVal value As DatabaseConnection)
            _pending = value
        End Set
    End Property

    ''' <summary>
    ''' Only pages that SetDirty or Owner must reach are kept here; pages created inline in AddPage
    ''' can't be reached afterwards.
    ''' </summary>
    Private _context As WizardContext
    Private _pending As DatabaseConnection
    Private _serverLibraryPage As FillInFieldPage
    Private _documentSourceTypePage As MappingPage
    Private _documentOptionPage As PermissionsPage
    Private _gridPage As GridPage
    Private _connectionAccountPage As ContextPage
End Class

''' <summary>
''' Unlike the other sets, its Owner setter leaves the FillInFieldPage text unchanged.
''' </summary>
Friend Class ReportPageSet
	Inherits PageSetBase
	Implements IContextOwner

	Friend Sub New(ByVal source As WizardContext)
		_context = source
	End Sub


    Public Overrides Sub Initialize()
        _fileSize = New ImportSourcePage(False, Strings2.ImportSourceCaption())
        _documentSourceTypePage = New MappingPage()
        _connectionAccountPage = New ContextPage(_context)
        _serverLibraryPage = New FillInFieldPage(True, False)
        _transferMethodPage = New ImportMappingPage(_context, False)
        _documentOptionPage = New PermissionsPage(_context)

        AddPage(New TitlePage())
        AddPage(_fileSize)
        AddPage(_serverLibraryPage)
        AddPage(_transferMethodPage)
        AddPage(_documentOptionPage)
        AddPage(New OptionsPage(_context))
        AddPage(New ExistingFileSettingsPage(_context))
        AddPage(_documentSourceTypePage)
        AddPage(_connectionAccountPage)
        AddPage(New EndPage())

    End Sub

	''' <summary>
	''' The first two branches test the page's type, but the third compares references, so only this
	''' set's own _fileSize instance marks the server library page.
	''' </summary>
	Public Overrides Sub SetDirty(ByVal page As WizardPageBase)
		MyBase.SetDirty(page)
        If TypeOf page Is FillInFieldPage Then
            Me._documentSourceTypePage.MarkDirty(True)
            Me._connectionAccountPage.MarkDirty(True)
        ElseIf TypeOf page Is ImportMappingPage Then
            _documentOptionPage.MarkDirty(True)
        ElseIf page Is _fileSize Then
            ' Only the title and import source pages come before the server library page. The
            ' title page (TitlePage) has no values and is no ReportData page, so it never reaches
            ' this overload; only a change on the import source page refreshes it.
            _serverLibraryPage.MarkDirty(True)
        End If
    End Sub

    Public Property Owner As WizardContext Implements IContextOwner.Owner
        Get
            Return _context
        End Get
        Set(ByVal value As WizardContext)
            _context = value
        End Set
    End Property

	Private _context As WizardContext
	Private _documentSourceTypePage As MappingPage
	Private _serverLibraryPage As FillInFieldPage
	Private _transferMethodPage As ImportMappingPage
	Private _documentOptionPage As PermissionsPage
	Private _fileSize As ImportSourcePage
	Private _connectionAccountPage As ContextPage
End Class

''' <summary>
''' No PermissionsPage is added here, so a change on ImportMappingPage is only recorded by the base
''' class.
''' </summary>
Friend Class SummaryPageSet
	Inherits PageSetBase
	Implements IContextOwner

	Friend Sub New(ByVal source As WizardContext)
		_context = source
	End Sub

    Public Overrides Sub Initialize()
        _documentSourceTypePage = New MappingPage()
        _connectionAccountPage = New ContextPage(_context)
        _serverLibraryPage = New FillInFieldPage(True, True)
        AddPage(New SummaryPage())
        AddPage(New CredentialsPage(_context))
        AddPage(_serverLibraryPage)
        AddPage(New ImportMappingPage(_context, True))
        AddPage(New CheckOutOptionsPage(_context))
        AddPage(_documentSourceTypePage)
        AddPage(_connectionAccountPage)
        AddPage(New EndPage())
    End Sub

	''' <summary>
	''' A CredentialsPage change marks only the ContextPage, while a FillInFieldPage change marks
	''' only the MappingPage.
	''' </summary>
	Public Overrides Sub SetDirty(ByVal page As WizardPageBase)
		MyBase.SetDirty(page)
        If TypeOf page Is FillInFieldPage Then
            Me._documentSourceTypePage.MarkDirty(True)
        ElseIf TypeOf page Is CredentialsPage Then
            _connectionAccountPage.MarkDirty(True)
        End If
    End Sub

    Public Property Owner As WizardContext Implements IContextOwner.Owner
        Get
            Return _context
        End Get
        Set(ByVal value As WizardContext)
            _context = value
            _serverLibraryPage.DisplayText = DirectCast(_context, DocumentWithMacro).GetVersion()
        End Set
    End Property

	Private _context As WizardContext
	Private _documentSourceTypePage As MappingPage
	Private _serverLibraryPage As FillInFieldPage
    Private _connectionAccountPage As ContextPage

End Class

''' <summary>
''' After the preview page and ImportSourcePage2, the pages depend on the mode string that the
''' context's GetVersion returns when Initialize runs.
''' </summary>
Public Class ModePageSet
    Inherits PageSetBase
    Implements IContextOwner

    Friend Sub New(ByVal source As WizardContext)
        _context = source
    End Sub

    Public Overrides Sub Initialize()
        _fileSize = New ImportSourcePage(False, Strings2.ImportSourceCaption())

        _documentSourceTypePage = New MappingPage()
        _connectionAccountPage = New ContextPage(_context)
        _documentOptionPage = New PermissionsPage(_context)
        AddPage(New PreviewPage())
        AddPage(New ImportSourcePage2(_context))

        ' The version string is compared with the three mode strings in turn. For example, a
        ' context returning Strings2.ExtendedMode() gets ImportSourcePage, FillInFieldPage,
        ' ImportMappingPage, PermissionsPage, OptionsPage, ExistingFileSettingsPage, MappingPage,
        ' ContextPage and EndPage. When no mode matches, only the first two pages are added and
        ' _serverLibraryPage stays Nothing.
        Select Case DirectCast(_context, DocumentWithMacro).GetVersion()
            Case Strings2.StandardMode()
                _serverLibraryPage = New FillInFieldPage(True, False)
                AddPage(_serverLibraryPage)
                AddPage(New ImportMappingPage(_context, False))
                AddPage(_documentOptionPage)
                AddPage(New ExistingFileSettingsPage(_context))
                AddPage(_documentSourceTypePage)
                AddPage(_connectionAccountPage)
                AddPage(New EndPage())

            Case Strings2.ExtendedMode()
                _serverLibraryPage = New FillInFieldPage(True, False)
                AddPage(_fileSize)
                AddPage(_serverLibraryPage)
                AddPage(New ImportMappingPage(_context, False))
                AddPage(_documentOptionPage)
                AddPage(New OptionsPage(_context))
                AddPage(New ExistingFileSettingsPage(_context))
                AddPage(_documentSourceTypePage)
                AddPage(_connectionAccountPage)
                AddPage(New EndPage())

            Case Strings2.CheckOutMode()
                _serverLibraryPage = New FillInFieldPage(True, True)
                AddPage(New CredentialsPage(_context))
                AddPage(_serverLibraryPage)
                AddPage(New ImportMappingPage(_context, False))
                AddPage(New CheckOutOptionsPage(_context))
                AddPage(_documentSourceTypePage)
                AddPage(_connectionAccountPage)
                AddPage(New EndPage())

        End Select
    End Sub

    ''' <summary>
    ''' The same marking holds in every mode, since MappingPage, ContextPage and PermissionsPage are
    ''' created before the mode is chosen.
    ''' </summary>
    Public Overrides Sub SetDirty(ByVal page As WizardPageBase)
        MyBase.SetDirty(page)
        If TypeOf page Is FillInFieldPage Then
            Me._documentSourceTypePage.MarkDirty(True)
            Me._connectionAccountPage.MarkDirty(True)

        ElseIf TypeOf page Is ImportMappingPage Then
            _documentOptionPage.MarkDirty(True)

        End If
    End Sub

    Public Property Owner As WizardContext Implements IContextOwner.Owner
        Get
            Return _context
        End Get
        Set(ByVal value As WizardContext)
            _context = value
            ' Only the text is reset to the new context's mode string; the page sequence chosen in
            ' Initialize does not change here.
            _serverLibraryPage.DisplayText = DirectCast(_context, DocumentWithMacro).GetVersion()
        End Set
    End Property

    Private _context As WizardContext
    Private _documentSourceTypePage As MappingPage
    Private _serverLibraryPage As FillInFieldPage
    Private _documentOptionPage As PermissionsPage
    Private _fileSize As ImportSourcePage
    Private _connectionAccountPage As ContextPage

End Class

End Namespace
