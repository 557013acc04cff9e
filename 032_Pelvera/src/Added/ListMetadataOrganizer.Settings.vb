' What App\Export\ListMetadataOrganizer.vb, App\Export\ExportRequest.vb and App\Caching\UrlValidator.vb use and no file
' holds, written from those files: the organizer's export settings (ExportRunSettings) and their three option enums, its
' Invoke delegate (UiCall), and the hidden string tables' missing members (placeholders returning their own names).
Imports System.Net
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI.Utilities

Namespace Pelvera.SharePoint.Remoting.UI.Utilities

    ''' <summary>Which part of a list or folder an export walks.</summary>
    Friend Enum TraversalOptions
        ''' <summary>Items of every level; folders are walked but not exported.</summary>
        AllItems
        ''' <summary>Folders of every level; no items.</summary>
        AllFolders
        ''' <summary>Items and folders of the starting level only.</summary>
        CurrentLevel
    End Enum

    ''' <summary>The address an exported row is keyed by.</summary>
    Friend Enum ExportOptions
        ''' <summary>The item's or folder's own address.</summary>
        AbsoluteURL
        ''' <summary>The address of its containing folder.</summary>
        BaseURL
    End Enum

    ''' <summary>Whether an export adds one row per earlier version.</summary>
    Friend Enum VersionOptions
        CurrentVersion
        AllVersions
    End Enum

End Namespace

Namespace App.Export

    ''' <summary>The settings of one metadata export run by ListMetadataOrganizer.</summary>
    Friend Class ExportRunSettings
        Public Credentials As NetworkCredential
        ''' <summary>The columns to export, keyed by name (display names, until the organizer swaps in InternalExportFieldCollection).</summary>
        Public ExportFieldCollection As New Dictionary(Of String, String)
        ''' <summary>The same columns keyed by internal name.</summary>
        Public InternalExportFieldCollection As New Dictionary(Of String, String)
        ''' <summary>The list's fields that the exported values are read for.</summary>
        Public FieldObjCollection As SPFieldCollection
        Public TraverseOption As TraversalOptions
        Public ExportOption As ExportOptions
        Public versionExportOption As VersionOptions
        Public canRetrieveVersions As Boolean
    End Class

    ''' <summary>A call run through Control.Invoke on the form's thread, returning its result.</summary>
    Friend Delegate Function UiCall(Of T)() As T

    ''' <summary>Hidden string table: its byte block is in no file, so each member returns its own name.</summary>
    Friend NotInheritable Class ba
        Friend Shared Function cbm() As String
            Return NameOf(cbm)
        End Function
    End Class

End Namespace

Namespace X4McA

    ''' <summary>Hidden string table: its byte block is in no file, so each member returns its own name.</summary>
    Friend NotInheritable Class lg
        Friend Shared Function hua() As String
            Return NameOf(hua)
        End Function

        Friend Shared Function hub() As String
            Return NameOf(hub)
        End Function
    End Class

End Namespace

Namespace App.Caching

    ''' <summary>The source a ParsedEntry was read from; the files give it no members.</summary>
    Public Class EntrySource
    End Class

End Namespace
