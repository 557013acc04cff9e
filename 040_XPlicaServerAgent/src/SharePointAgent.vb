' Implements the migration agent service by launching Migrator.exe from the application folder
' under stored credentials and keeping a status text in memory for each launched job. The service
' behaviour is a single instance, so the status dictionary and the credential fields are shared by
' every call. A client sets credentials with UpdateUserNameAndPassword and starts work with
' CreateExportRequest, CreateImportRequest or CalculateMemorySpaceNeeded. Each of these makes a
' new GUID, passes it to the child as an ID: argument and returns it. The client then reads or
' replaces the job's text through GetExportRequestMessage and UpdateExportRequest.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.ServiceModel
Imports System.Text
Imports Pelvera.SharePoint.Utilities.Licensing
Imports System.Security.Cryptography
<System.ServiceModel.ServiceBehavior(InstanceContextMode:= _
System.ServiceModel.InstanceContextMode.Single)>  _
Public Class SharePointAgent
    Implements ISharePointAgent

    ''' <summary>
    ''' Maps each job GUID to its latest status text. Entries are added on launch or when an unknown
    ''' id is looked up, and nothing in this class removes them.
    ''' </summary>
    Private migrationStatusGuide As New Dictionary(Of Guid, String)
    Private user As String = String.Empty
    Private usrDomain As String = String.Empty
    ''' <summary>
    ''' Holds the decrypted password that every launch passes to ProcessStartInfo.
    ''' UpdateUserNameAndPassword fills it.
    ''' </summary>
    Private securedPassword As New SecureString

    Public Function CreateExportRequest(ByVal url As String, ByVal ot As String, ByVal exDep As String, ByVal loc As String, ByVal des As String, ByVal sec As String, ByVal ver As String, ByVal port As String, ByVal isUpgrade As String) As String Implements ISharePointAgent.CreateExportRequest
        Dim uId As Guid = Guid.Empty
        Try
            uId = Guid.NewGuid
            ' Builds ten quoted arguments in a fixed order: url, OT:, location, DE:, SE:, VR:,
            ' ID:, EX:, port, upgrade flag. Each value goes through EscapeArgument so that quotes
            ' and trailing backslashes cannot end its quoted span early. The GUID needs no
            ' escaping because its text is only hex digits and hyphens.
            Dim args As String = String.Format("""{0}"" ""OT:{1}"" ""{2}"" ""DE:{3}"" ""SE:{4}"" ""VR:{5}"" ""ID:{6}"" ""EX:{7}"" ""{8}"" ""{9}""", EscapeArgument(url), EscapeArgument(ot), EscapeArgument(loc), EscapeArgument(des), EscapeArgument(sec), EscapeArgument(ver), uId.ToString(), EscapeArgument(exDep), EscapeArgument(port), EscapeArgument(isUpgrade))
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "ExportRequest[args]", args.ToString)
            Dim ex As New ProcessStartInfo()
            ex.FileName = Application.StartupPath & "\Migrator.exe"
            ex.Arguments = args
            ex.WindowStyle = ProcessWindowStyle.Minimized
            ex.UseShellExecute = False
            ' While user is still empty, as it is before any successful UpdateUserNameAndPassword
            ' call, Process.Start ignores the credentials and runs the child under the service's
            ' own account.
            ex.UserName = user
            ex.Domain = usrDomain
            ex.Password = securedPassword
            Process.Start(ex)
            ' The status entry is added only after Process.Start succeeds. A failed launch
            ' therefore leaves no entry, and the caller gets text starting with ExError: instead
            ' of a GUID.
            migrationStatusGuide.Add(uId, "Export process has commenced at " & Environment.MachineName)
            Return uId.ToString()
        Catch ex As Exception
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "ExportRequest", ex.Message)
            uId = Guid.Empty
            Return "ExError:" & ex.Message
        End Try
    End Function

    Public Function CreateImportRequest(ByVal url As String, ByVal loc As String, ByVal webPart As String, ByVal sec As String, ByVal uVer As String, ByVal imUserOp As String, ByVal sT As String, ByVal objType As String, ByVal port As String, ByVal isUpgrade As String) As String Implements ISharePointAgent.CreateImportRequest
        Dim uId As Guid = Guid.Empty
        Try
            uId = Guid.NewGuid
            ' Builds eleven quoted arguments. Here the location follows the url directly and ID:
            ' comes third, unlike the export layout.
            Dim args As String = String.Format("""{0}"" ""{1}"" ""ID:{2}"" ""WP:{3}"" ""SE:{4}"" ""UV:{5}"" ""IU:{6}"" ""ST:{7}"" ""OT:{8}"" ""{9}"" ""{10}""", EscapeArgument(url), EscapeArgument(loc), uId.ToString(), EscapeArgument(webPart), EscapeArgument(sec), EscapeArgument(uVer), EscapeArgument(imUserOp), EscapeArgument(sT), EscapeArgument(objType), EscapeArgument(port), EscapeArgument(isUpgrade))
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "ImportRequest[args]", args.ToString)
            Dim im As New ProcessStartInfo()
            im.FileName = Application.StartupPath & "\Migrator.exe"
            im.Arguments = args
            im.WindowStyle = ProcessWindowStyle.Minimized
            im.UseShellExecute = False
            im.UserName = user
            im.Domain = usrDomain
            im.Password = securedPassword
            Process.Start(im)
            ' As with export, an entry exists only for a process that launched; a failure returns
            ' text starting with "ImError: ".
            migrationStatusGuide.Add(uId, "Import process has commenced at " & Environment.MachineName)
            Return uId.ToString()
        Catch ex As Exception
            uId = Guid.Empty
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "ImportRequest", ex.Message)
            Return "ImError: " & ex.Message
        End Try
    End Function

    Public Function GetExportRequestMessage(ByVal id As String) As String Implements ISharePointAgent.GetExportRequestMessage
        Dim msg As String = String.Empty
        ' The GUID constructor runs before the Try, so text that is not a valid GUID raises to the
        ' caller rather than becoming a status message.
        Dim uId As Guid = New Guid(id)
        Try
            If (migrationStatusGuide.ContainsKey(uId)) Then
                msg = migrationStatusGuide.Item(uId)
            Else
                ' An unknown id is recorded with this error text. Later lookups then return the
                ' same message, and UpdateExportRequest can overwrite it.
                msg = "Error: No export process is identified..."
                migrationStatusGuide.Add(uId, msg)
            End If
        Catch ex As Exception
            msg = ex.InnerException.ToString + Environment.NewLine + ex.StackTrace
            ' Item assignment adds or replaces, so the error is stored whether or not the id was
            ' present.
            migrationStatusGuide.Item(uId) = "Error:" & msg
        End Try
        Return msg
    End Function

    Public Function UpdateExportRequest(ByVal id As String, ByVal message As String) As Boolean Implements ISharePointAgent.UpdateExportRequest
        Dim isUp As Boolean = False
        Dim uId As Guid = New Guid(id)
        Try
            ' Only ids already in the dictionary are updated; an unknown id returns False and adds
            ' nothing.
            If (migrationStatusGuide.ContainsKey(uId)) Then
                migrationStatusGuide(uId) = message
                isUp = True
            End If

        Catch ex As Exception
            isUp = False
            message = ex.InnerException.ToString + Environment.NewLine + ex.StackTrace
            migrationStatusGuide.Item(uId) = "Error:" & message
        End Try
        Return isUp
    End Function

    Public Function CalculateMemorySpaceNeeded(ByVal url As String, ByVal port As String, ByVal objectType As String, ByVal descandants As String) As String Implements ISharePointAgent.CalculateMemorySpaceNeeded
        Dim uId As Guid = Guid.Empty
        Try
            uId = Guid.NewGuid
            ' Unlike export and import, the entry is created before launching, so it exists even
            ' if Process.Start then throws.
            migrationStatusGuide.Add(uId, "Processing your request...")
            ' Builds five arguments. The port carries a PN: prefix here, whereas export and import
            ' pass it without a prefix.
            Dim args As String = "" & String.Format("""{0}"" ""PN:{1}"" ""ID:{2}"" ""OT:{3}"" ""DE:{4}""", EscapeArgument(url), EscapeArgument(port), uId, EscapeArgument(objectType), EscapeArgument(descandants))
            Dim m_memoryFile As New ProcessStartInfo
            m_memoryFile.FileName = Application.StartupPath & "\Migrator.exe"
            ' This job runs hidden with no window at all.
            m_memoryFile.CreateNoWindow = True
            m_memoryFile.WindowStyle = ProcessWindowStyle.Hidden
            m_memoryFile.UseShellExecute = False
            m_memoryFile.Arguments = args
            m_memoryFile.UserName = user
            m_memoryFile.Domain = usrDomain
            m_memoryFile.Password = securedPassword
            Process.Start(m_memoryFile)
            Return uId.ToString()
        Catch ex As Exception
            uId = Guid.Empty
            Return "WSError: USR: " & user & " Pass: " & securedPassword.ToString & ex.Message
        End Try
    End Function

    ' Escapes a value so that it stays a single quoted command-line argument.
    Private Shared Function EscapeArgument(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Dim sb As New StringBuilder
        ' Counts the run of backslashes since the last other character. They are written only once
        ' it is known what follows them.
        Dim backslashes As Integer = 0
        For Each ch As Char In value
            If ch = "\"c Then
                backslashes += 1
            Else
                If ch = """"c Then
                    ' Backslashes before a quote are doubled, and one more escapes the quote
                    ' itself: a\"b becomes a\\\"b.
                    sb.Append("\"c, backslashes * 2 + 1)
                Else
                    ' Before any other character, backslashes are literal and are copied
                    ' unchanged.
                    sb.Append("\"c, backslashes)
                End If
                sb.Append(ch)
                backslashes = 0
            End If
        Next
        ' A trailing run is doubled so that the closing quote added by the caller still ends the
        ' argument: C:\dir\ becomes C:\dir\\.
        sb.Append("\"c, backslashes * 2)
        Return sb.ToString()
    End Function

    Private Function DecryptPassword(ByVal encryptedPassword As String) As String
        Try
            Return Getpassword(encryptedPassword, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", 1000, "IV_PLACEHOLDER16", 256)
        Catch ex As Exception
            ' Any failure is rethrown as a CryptographicException with a DError: prefix and the
            ' original as its inner exception. UpdateUserNameAndPassword catches it and returns
            ' the message.
            Throw New CryptographicException("DError: " & ex.Message, ex)
        End Try
    End Function

    Public Sub StopMigration(ByVal id As String) Implements ISharePointAgent.StopMigration
        Try
            ' Stops the shared host, using the port of its first base address, only when a host
            ' exists. Failures are logged rather than returned to the client.
            If Not XPlicaSPServerAgent.host Is Nothing Then
                XPlicaSPServerAgent.stopRunning(XPlicaSPServerAgent.host, XPlicaSPServerAgent.host.BaseAddresses(0).Port.ToString())
            End If
        Catch ex As Exception
            StartUp.errorLogWriter.WriteToLog("SharePointAgent", "StopMigration", ex.Message)
        End Try
    End Sub

    Public Function UpdateUserNameAndPassword(ByVal userName As String, ByVal password As String, ByVal domain As String) As String Implements ISharePointAgent.UpdateUserNameAndPassword
        Try
            ' user is cleared first and set only after the password has been rebuilt in full. A
            ' failed decryption therefore never leaves a user name paired with an empty or partial
            ' password.
            user = String.Empty
            usrDomain = domain
            securedPassword.Clear()
            password = DecryptPassword(password)
            ' The SecureString is filled one character at a time through AppendChar.
            For Each ch As Char In password.ToCharArray()
                securedPassword.AppendChar(ch)
            Next
            user = userName
            StartUp.errorLogWriter.WriteToLog("XPlicaSPServerAgent", "updateUsernameAndPassword", user)
            ' Returns "Updated" on success or the exception message on failure, so callers must
            ' compare the returned text.
            Return "Updated"
        Catch ex As Exception
            StartUp.errorLogWriter.WriteToLog("XPlicaSPServerAgent", "updateUsernameAndPassword", ex.Message)
            Return ex.Message
        End Try
    End Function
End Class
