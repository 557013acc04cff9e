' Checks and updates the licence state kept in the file named by
' Fennodex_LicEvaluation.gstrConfigFileName, always through
' Fennodex_LicEvaluation.GetORPutLicenseInfo with a read, write or machine key. IsItFirstTime
' points the class at an application folder via SetAppPath and reads the stored state. For the two
' evaluation states it shows the CodigoInstal dialog with the ID from GetIDFromCFG, and writes
' g.FullCode when the entered password equals RotatePass of that ID. ConfigureMechine records the
' computer name and writes the g.EvalCode/g.EvalMoreCode state pair, and CheckState turns stored
' fields into a numeric code. gszStatusMessage carries a suffix from helper methods to Eva_MsgBox.
Option Strict Off
Option Explicit On
Public Class Fennodex_LicAutoConfig
    ''' <summary>
    ''' Status suffix shared between methods: LoadConfiguration and RotatePass set it on exit, the
    ''' public methods clear it before reporting, and Eva_MsgBox appends it, with the g.ErrorState
    ''' prefix, to the prompt.
    ''' </summary>
    Private gszStatusMessage As String
    ''' <summary>
    ''' Returns 4 when no installation type is stored, 5 when the stored product is missing or
    ''' differs from szProductName, and 6 when no serial is stored or it does not match; otherwise
    ''' it returns 0, 1 or 2 from the installation type and state. An error after the handler is set
    ''' also returns 0, so a caller cannot tell a failure from the g.IniEval result.
    ''' </summary>
    Public Function CheckState(ByVal szProductName As String, ByVal szVersion As String) As Short
        Dim iState As Short
        ' Rebuilds the file names from the stored application path before reading; this runs
        ' before On Error is set, so an error here is not turned into a 0 result.
        SetAppPath(Fennodex_LicEvaluation.gszAppPath)
        On Error GoTo hell 'ERROR HANDLING
        Dim szState As String = ""
        Dim szTypeInstallation As String
        Dim szSerial As String
        Dim szStoredProduct As String = ""
        szSerial = ""
        szTypeInstallation = ""
        Dim szConfigFileName As String
        Dim szProduct As String
        Dim ProductVersion As String
        szConfigFileName = Fennodex_LicEvaluation.gstrConfigFileName
        szProduct = szProductName
        ProductVersion = szVersion
        Dim tmpSerial
        Dim szPrevState As String = ""
        Dim szPurchaserName As String = ""
        Dim szPurchaserCompany As String = ""
        Dim szPurchaserPhone As String = ""
        Dim szPurchaserEmail As String = ""
        Dim lNumClients As Short = 0
        Dim lNumSever As String = ""
        Dim szPurchaserCountry As String = ""
        Dim szPurchaserProvince As String = ""
        Dim szPurchaserPostalCode As String = ""
        Dim szPurchaserAddress As String = ""
        Dim szPresalesContactName As String = ""
        Dim ExpSerialNumber As String = ""
        Dim szPresalesContactPhone As String = ""
        Dim szPresalesContactEmail As String = ""
        Dim szCommentaries As String = ""
        Dim Exp_SN As String = ""
        Dim szNeedSentOut As String = ""
        Dim PurSer As String = ""

        ' Reads the stored record with g.ReadKey; the checks below look only at
        ' szTypeInstallation, szStoredProduct, szSerial and szState, and no other argument is used
        ' afterwards in this method.
        Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.ReadKey, szConfigFileName, _
                                            szProduct, ProductVersion, szPrevState, szState, szStoredProduct, _
                                            szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                            szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                            szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                            szPresalesContactName, ExpSerialNumber, szPresalesContactPhone, szPresalesContactEmail, _
                                            szCommentaries, Exp_SN, szNeedSentOut, PurSer)

        ' The checks run in this order, so an empty installation type wins over a product
        ' mismatch, which wins over a missing serial. Example: a stored product different from
        ' szProductName together with an empty serial gives 5, not 6.
        If szTypeInstallation = "" Then
            iState = 4
        ElseIf szStoredProduct = "" Then
            iState = 5
        ElseIf szProductName <> szStoredProduct Then
            iState = 5
        ElseIf szSerial = "" Then
            iState = 6
        Else
            ' Only the text before the first g.DashChar in szVersion is compared with the stored
            ' serial; a version without g.DashChar is compared whole, since Split then returns a
            ' one-element array.
            tmpSerial = Split(szVersion, g.DashChar)
            If UBound(tmpSerial) >= 0 Then
                If tmpSerial(0) = szSerial Then
                    ' An installation type of g.MainMore or g.EvalMore gives 2 whatever szState
                    ' holds; otherwise the lower-cased state picks 0, 1 or 2, and a state matching
                    ' none of the three leaves iState at its default of 0.
                    If szTypeInstallation = g.MainMore Or szTypeInstallation = g.EvalMore Then
                        iState = 2
                    ElseIf LCase(szState) = g.IniEval Then
                        iState = 0
                    ElseIf LCase(szState) = g.IniEvalMore Then
                        iState = 1
                    ElseIf LCase(szState) = g.IniFull Then
                        iState = 2
                    End If
                Else
                    ' A serial that is present but differs from the version prefix gets the same
                    ' code 6 as a missing serial.
                    iState = 6
                End If

            End If

        End If
' Reached both by falling through after the checks and by an error jump, so Err.Number decides
' which result is returned.
hell:
        If Err.Number > 0 Then
            CheckState = 0
        Else
            CheckState = iState
        End If
    End Function
    ''' <summary>
    ''' Reads with g.MachineKey, passing the computer name, then writes the record with g.EvalCode
    ''' as previous state and g.EvalMoreCode as current state. Returns True unless either call
    ''' raises an error, in which case a critical g.ErrorConfig_ box is shown and False is returned.
    ''' </summary>
    Public Function ConfigureMechine(ByVal szProductName As String, ByVal szVersion As String) As Boolean
        On Error GoTo hell
        Dim ComputerName As String
        ' The machine name comes from the environment variable named by g.cComputerName.
        ComputerName = Environ(g.cComputerName)

        Dim szConfigFileName As String
        Dim szProduct As String
        Dim ProductVersion As String
        szConfigFileName = Fennodex_LicEvaluation.gstrConfigFileName
        szProduct = szProductName
        ProductVersion = szVersion
        Dim szPrevState As String = ""
        Dim szState As String = ""
        Dim szStoredProduct As String = ""
        Dim szPurchaserName As String = ""
        Dim szSerial As String = ""
        Dim szPurchaserCompany As String = ""
        Dim szTypeInstallation As String = ""
        Dim szPurchaserPhone As String = ""
        Dim szPurchaserEmail As String = ""
        Dim lNumClients As Short = 0
        Dim lNumSever As String = ""
        Dim szPurchaserCountry As String = ""
        Dim szPurchaserProvince As String = ""
        Dim szPurchaserPostalCode As String = ""
        Dim szPurchaserAddress As String = ""
        Dim szPresalesContactName As String = ""
        Dim szPresalesContactPhone As String = ""
        Dim szPresalesContactEmail As String = ""
        Dim szCommentaries As String = ""
        Dim Exp_SN As String = ""
        Dim szNeedSentOut As String = ""
        Dim PurSer As String = ""
        ' ComputerName goes in the same argument position from which GetIDFromCFG later takes the
        ' machine ID.
        Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.MachineKey, szConfigFileName, _
                                            szProduct, ProductVersion, szPrevState, szState, szStoredProduct, _
                                            szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                            szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                            szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                            szPresalesContactName, ComputerName, szPresalesContactPhone, szPresalesContactEmail, _
                                            szCommentaries, Exp_SN, szNeedSentOut, PurSer)

        ' Every argument is set again before the write, so the write sends exactly these values
        ' whatever the read left in the variables; only the state pair is non-empty.
        szConfigFileName = Fennodex_LicEvaluation.gstrConfigFileName
        szProduct = szProductName
        ProductVersion = szVersion
        szPrevState = g.EvalCode
        szState = g.EvalMoreCode
        szStoredProduct = ""
        szPurchaserName = ""
        szSerial = ""
        szPurchaserCompany = ""
        szTypeInstallation = ""
        szPurchaserPhone = ""
        szPurchaserEmail = ""
        lNumClients = 0
        lNumSever = ""
        szPurchaserCountry = ""
        szPurchaserProvince = ""
        szPurchaserPostalCode = ""
        szPurchaserAddress = ""
        szPresalesContactName = ""
        Dim ExpSerialNumber As String = ""
        szPresalesContactPhone = ""
        szPresalesContactEmail = ""
        szCommentaries = ""
        Exp_SN = ""
        szNeedSentOut = ""
        PurSer = ""

        Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.WriteKey, szConfigFileName, _
                                            szProduct, ProductVersion, szPrevState, szState, szStoredProduct, _
                                            szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                            szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                            szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                            szPresalesContactName, ExpSerialNumber, szPresalesContactPhone, szPresalesContactEmail, _
                                            szCommentaries, Exp_SN, szNeedSentOut, PurSer)

hell:
        ' Cleared before the message so no suffix left by an earlier LoadConfiguration or
        ' RotatePass call is appended to the error text.
        gszStatusMessage = ""
        If Err.Number > 0 Then
            Eva_MsgBox(g.ErrorConfig_, g.ErrorTitle_, MsgBoxStyle.Critical)
            ConfigureMechine = False
        Else
            ConfigureMechine = True
        End If
    End Function
    ''' <summary>
    ''' Maps each character of szState, lower-cased, to one of g.Value1 to g.Value10 through the
    ''' Select Case table and concatenates the results; characters matching no case are dropped, so
    ''' the output can be shorter than the input. Declared without a return type, it returns Object
    ''' under Option Strict Off.
    ''' </summary>
    Private Function LoadConfiguration(ByVal szState As String)
        On Error GoTo hell
        Dim i As Short
        Dim tmp As String
        tmp = ""
        For i = 1 To Len(szState)
            ' Mid$ takes one character per pass; for an empty szState the loop does not run and
            ' the result is the empty string.
            Select Case LCase(Mid$(szState, i, 1))
                Case g.Four_, g.Key1B, g.Key1C
                    tmp = tmp & g.Value1
                Case g.Five_, g.Key2B, g.ThreeLower_
                    tmp = tmp & g.Value2
                Case g.Six_, g.OneLower_, g.Key3C
                    tmp = tmp & g.Value3
                Case g.Nine_, g.Key4B, g.Key4C
                    tmp = tmp & g.Value4
                Case g.Zero_, g.Key5B, g.TwoLower_
                    tmp = tmp & g.Value5
                Case g.Seven_, g.Key6B, g.Key6C
                    tmp = tmp & g.Value6
                Case g.Eigth_, g.Key7B
                    tmp = tmp & g.Value7
                Case g.Key8A, g.Key8B
                    tmp = tmp & g.Value8
                Case g.Key9A, g.Key9B
                    tmp = tmp & g.Value9
                Case g.Key10A, g.Key10B
                    tmp = tmp & g.Value10
            End Select
        Next i
        LoadConfiguration = tmp
' Sets g.Loading_ as the status on every exit, success included; RotatePass overwrites it with
' g.Calculating_ right after.
hell:
        gszStatusMessage = g.Loading_
        If Err.Number > 0 Then
            LoadConfiguration = ""
        End If

    End Function
    ''' <summary>
    ''' Derives the expected activation password from a machine ID. Characters 1, 3, 5, 7 and 9 are
    ''' mapped by LoadConfiguration, and each resulting digit is mapped to a g character. Each of
    ''' those is upper-cased and replaced by its decimal character code, and the code string is
    ''' finally reordered. Any step that raises an error makes it return "".
    ''' </summary>
    Private Function RotatePass(ByVal szState As String) As String
        Dim i As Short
        Dim tmpPass As String
        Dim tmpState
        Dim tmpString As String
        Dim Part1 As String
        Dim Part2 As String
        Dim Part3 As String
        Dim Part4 As String
        Dim Part5 As String
        Dim Hola As String
        ' Mid$ returns an empty string past the end, so an ID shorter than nine characters yields
        ' fewer than five picked characters instead of an error.
        Part1 = Mid$(szState, 1, 1)
        Part2 = Mid$(szState, 3, 1)
        Part3 = Mid$(szState, 5, 1)
        Part4 = Mid$(szState, 7, 1)
        Part5 = Mid$(szState, 9, 1)
        Hola = Part1 & Part2 & Part3 & Part4 & Part5
        tmpState = LoadConfiguration(Hola)
        ' The handler is set only after LoadConfiguration, which has its own.
        On Error GoTo hell
        tmpString = ""
        tmpPass = ""
        For i = 1 To Len(tmpState)

            ' CShort parses each character of the mapped string; a character that is not a digit
            ' raises an error and the result becomes "".
            Select Case CShort(Mid$(tmpState, i, 1))
                Case 0
                    tmpString = tmpString & g.Zero_
                Case 1
                    tmpString = tmpString & g.OneLower_
                Case 2
                    tmpString = tmpString & g.TwoLower_
                Case 3
                    tmpString = tmpString & g.ThreeLower_
                Case 4
                    tmpString = tmpString & g.Four_
                Case 5
                    tmpString = tmpString & g.Five_
                Case 6
                    tmpString = tmpString & g.Six_
                Case 7
                    tmpString = tmpString & g.Seven_
                Case 8
                    tmpString = tmpString & g.Eigth_
                Case 9
                    tmpString = tmpString & g.Nine_
            End Select

        Next i
        For i = 1 To Len(tmpString)

            ' Asc gives the character code, appended as decimal digits with no separator, so codes
            ' of different lengths run together.
            tmpPass = tmpPass & Asc(UCase(Mid$(tmpString, i, 1)))
        Next i
        ' Keeps the last digit, then digits 2 through the second-to-last, dropping the first.
        ' Example: "656667" becomes "7" & "5666" = "75666". With fewer than two digits the Mid$
        ' length is negative, which raises an error and returns "".
        tmpPass = Right$(tmpPass, 1) & Mid$(tmpPass, 2, Len(tmpPass) - 2)
        RotatePass = tmpPass
hell:
        ' Sets g.Calculating_ on every exit; IsItFirstTime clears it before showing the
        ' invalid-password box.
        gszStatusMessage = g.Calculating_
        If Err.Number > 0 Then
            RotatePass = ""
        End If
    End Function
    ''' <summary>
    ''' Reads the record with g.ReadKey and returns what the read leaves in szMachineID, the
    ''' argument position ConfigureMechine fills with the computer name; returns "" on an error.
    ''' </summary>
    Public Function GetIDFromCFG(ByVal szProductName As String, ByVal szVersion As String) As String
        On Error GoTo hell
        Dim szMachineID As String

        szMachineID = ""
        Dim szConfigFileName As String
        Dim szProduct As String
        Dim ProductVersion As String
        szConfigFileName = Fennodex_LicEvaluation.gstrConfigFileName
        szProduct = szProductName
        ProductVersion = szVersion
        Dim szPrevState As String = ""
        Dim szState As String = ""
        Dim szStoredProduct As String = ""
        Dim szPurchaserName As String = ""
        Dim szSerial As String = ""
        Dim szPurchaserCompany As String = ""
        Dim szTypeInstallation As String = ""
        Dim szPurchaserPhone As String = ""
        Dim szPurchaserEmail As String = ""
        Dim lNumClients As Short = 0
        Dim lNumSever As String = ""
        Dim szPurchaserCountry As String = ""
        Dim szPurchaserProvince As String = ""
        Dim szPurchaserPostalCode As String = ""
        Dim szPurchaserAddress As String = ""
        Dim szPresalesContactName As String = ""
        Dim szPresalesContactPhone As String = ""
        Dim szPresalesContactEmail As String = ""
        Dim szCommentaries As String = ""
        Dim Exp_SN As String = ""
        Dim szNeedSentOut As String = ""
        Dim PurSer As String = ""
        Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.ReadKey, szConfigFileName, _
                                            szProduct, ProductVersion, szPrevState, szState, szStoredProduct, _
                                            szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                            szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                            szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                            szPresalesContactName, szMachineID, szPresalesContactPhone, szPresalesContactEmail, _
                                            szCommentaries, Exp_SN, szNeedSentOut, PurSer)
hell:
        ' Clears the status suffix on both the success and the error path.
        gszStatusMessage = ""
        If Err.Number > 0 Then
            GetIDFromCFG = ""
        Else
            GetIDFromCFG = szMachineID
        End If
    End Function
    ''' <summary>
    ''' Shows a message box whose prompt has the status suffix appended. IsNothing on the
    ''' MsgBoxStyle value is never true, so only a Title of Nothing reaches a shorter form; the
    ''' shown callers pass both title and style and take the last branch.
    ''' </summary>
    Private Function Eva_MsgBox(ByVal Prompt As String, Optional ByRef Title As String = "", _
                                Optional ByRef Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As Short
        If Len(gszStatusMessage) > 0 Then
            ' The prefix is stored back into the field itself, so the suffix keeps g.ErrorState
            ' after the call.
            gszStatusMessage = g.ErrorState & gszStatusMessage
        End If
        If IsNothing(Buttons) And IsNothing(Title) Then
            Eva_MsgBox = MsgBox(Prompt & gszStatusMessage)
        ElseIf IsNothing(Buttons) And Not IsNothing(Title) Then
            Eva_MsgBox = MsgBox(Prompt & gszStatusMessage, , Title)
        ElseIf Not IsNothing(Buttons) And IsNothing(Title) Then
            Eva_MsgBox = MsgBox(Prompt & gszStatusMessage, Buttons)
        Else
            Eva_MsgBox = MsgBox(Prompt & gszStatusMessage, Buttons, Title)
        End If

    End Function
    ''' <summary>
    ''' Builds the config and activation file paths from szAppPath and stores the path; an empty
    ''' szAppPath changes nothing.
    ''' </summary>
    Public Sub SetAppPath(ByVal szAppPath As String)

        If szAppPath <> "" Then
            ' A separator is inserted only when the path lacks a trailing g.PathSeparator, so it
            ' is never doubled.
            If Right$(szAppPath, 1) <> g.PathSeparator Then
                Fennodex_LicEvaluation.gstrConfigFileName = szAppPath & g.PathSeparator & Fennodex_LicEvaluation.strConfigFileName
                Fennodex_LicEvaluation.gstrActivateInfoFileName = szAppPath & g.PathSeparator & Fennodex_LicEvaluation.strActInfoFileName
            Else
                Fennodex_LicEvaluation.gstrConfigFileName = szAppPath & Fennodex_LicEvaluation.strConfigFileName
                Fennodex_LicEvaluation.gstrActivateInfoFileName = szAppPath & Fennodex_LicEvaluation.strActInfoFileName
            End If
            Fennodex_LicEvaluation.gszAppPath = szAppPath
        End If

    End Sub

    ''' <summary>
    ''' Returns False for a stored full state, or after a matching password has been written as
    ''' g.FullCode. Returns True while the install stays in an evaluation state, when bPasswordOk is
    ''' not set or the password does not match, and on any error. A decoded state matching none of
    ''' the three compared states returns False, the Boolean default.
    ''' </summary>
    Public Function IsItFirstTime(ByVal szProductName As String, ByVal szVersion As String, ByVal szPath As String) As Boolean
        Dim char_length As Integer

        ' SetAppPath runs first so the File.Exists check and every read and write use the folder
        ' given in szPath.
        SetAppPath(szPath)
        On Error GoTo no_read_ini
        Dim frmCode As New CodigoInstal
        Dim szID As String
        Dim NewState As String
        ' CurrentState starts as 255 spaces and is the argument that receives the stored state;
        ' only its first char_length characters go to Deentinf.
        Dim CurrentState As String = Space(255)
        Dim szPrevState As String
        Dim szState As String
        Dim szStoredProduct As String
        Dim szPurchaserName As String
        Dim szSerial As String
        Dim szPurchaserCompany As String
        Dim szTypeInstallation As String
        Dim szPurchaserPhone As String
        Dim szPurchaserEmail As String
        Dim lNumClients As Short
        Dim lNumSever As String
        Dim szPurchaserCountry As String
        Dim szPurchaserProvince As String
        Dim szPurchaserPostalCode As String
        Dim szPurchaserAddress As String
        Dim szPresalesContactName As String
        Dim ExpSerialNumber As String
        Dim szPresalesContactPhone As String
        Dim szPresalesContactEmail As String
        Dim szCommentaries As String
        Dim Exp_SN As String
        Dim szNeedSentOut As String
        Dim PurSer As String
        ' A missing config file raises error 100, which jumps to no_read_ini and returns True.
        If System.IO.File.Exists(Fennodex_LicEvaluation.gstrConfigFileName) Then
            szPrevState = ""
            szStoredProduct = ""
            szPurchaserName = ""
            szSerial = ""
            szPurchaserCompany = ""
            szTypeInstallation = ""
            szPurchaserPhone = ""
            szPurchaserEmail = ""
            lNumClients = 0
            lNumSever = ""
            szPurchaserCountry = ""
            szPurchaserProvince = ""
            szPurchaserPostalCode = ""
            szPurchaserAddress = ""
            szPresalesContactName = ""
            ExpSerialNumber = ""
            szPresalesContactPhone = ""
            szPresalesContactEmail = ""
            szCommentaries = ""
            Exp_SN = ""
            szNeedSentOut = ""
            PurSer = ""
            Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.ReadKey, Fennodex_LicEvaluation.gstrConfigFileName, _
                                                szProductName, szVersion, szPrevState, CurrentState, szStoredProduct, _
                                                szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                                szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                                szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                                szPresalesContactName, ExpSerialNumber, szPresalesContactPhone, szPresalesContactEmail, _
                                                szCommentaries, Exp_SN, szNeedSentOut, PurSer)
        Else
            Error 100
        End If

        ' Only a positive char_length reaches Deentinf; otherwise error 100 also ends at
        ' no_read_ini with True.
        If char_length > 0 Then
            NewState = Fennodex_LicEvaluation.Deentinf(1, Left((CurrentState), char_length))
        Else
            Error 100
        End If

        ' The decoded state is compared lower-cased with the g.IniEval, g.IniEvalMore and
        ' g.IniFull constants.
        If LCase(NewState) = g.IniEval Then
            ' ConfigureMechine writes the g.EvalMoreCode state before the dialog opens; its
            ' Boolean result is not checked.
            ConfigureMechine(szProductName, szVersion)
            IsItFirstTime = True
            ' For the Exchange product code the ID is shown with its first and last characters
            ' repeated, e.g. "ABCD" is displayed as "AABCDD"; the password check still uses the
            ' plain ID.
            If Fennodex_LicEvaluation.iProductCode = Fennodex_LicEvaluation.ProductInfo.Exchange Then
                szID = GetIDFromCFG(szProductName, szVersion)
                frmCode.lblPID.Text = Left(szID, 1) & szID & Right(szID, 1)
            Else
                frmCode.lblPID.Text = GetIDFromCFG(szProductName, szVersion)
            End If
            ' After the modal dialog closes, the outcome is read from
            ' Fennodex_LicEvaluation.bPasswordOk and Fennodex_LicEvaluation.szPassword.
            frmCode.ShowDialog()
            If Fennodex_LicEvaluation.bPasswordOk Then
                ' The ID is read again here, after ConfigureMechine's write, so the password is
                ' checked against the ID currently stored.
                If RotatePass(GetIDFromCFG(szProductName, szVersion)) = Fennodex_LicEvaluation.szPassword Then
                    szPrevState = g.EvalCode
                    szState = g.FullCode
                    szStoredProduct = ""
                    szPurchaserName = ""
                    szSerial = ""
                    szPurchaserCompany = ""
                    szTypeInstallation = ""
                    szPurchaserPhone = ""
                    szPurchaserEmail = ""
                    lNumClients = 0
                    lNumSever = ""
                    szPurchaserCountry = ""
                    szPurchaserProvince = ""
                    szPurchaserPostalCode = ""
                    szPurchaserAddress = ""
                    szPresalesContactName = ""
                    ExpSerialNumber = ""
                    szPresalesContactPhone = ""
                    szPresalesContactEmail = ""
                    szCommentaries = ""
                    Exp_SN = ""
                    szNeedSentOut = ""
                    PurSer = ""
                    ' Writes g.EvalCode as previous state and g.FullCode as current, with every
                    ' other field empty.
                    Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.WriteKey, Fennodex_LicEvaluation.gstrConfigFileName, _
                                                        szProductName, szVersion, szPrevState, szState, szStoredProduct, _
                                                        szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                                        szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                                        szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                                        szPresalesContactName, ExpSerialNumber, szPresalesContactPhone, szPresalesContactEmail, _
                                                        szCommentaries, Exp_SN, szNeedSentOut, PurSer)
                    IsItFirstTime = False
                Else
                    ' Cleared so the g.Calculating_ text left by RotatePass is not appended to the
                    ' invalid-password message.
                    gszStatusMessage = ""
                    Eva_MsgBox(g.InvalidPassword_, g.InvalidPasswordTitle_, MsgBoxStyle.Critical)
                    IsItFirstTime = True
                End If
            Else
                IsItFirstTime = True
            End If
        ElseIf LCase(NewState) = g.IniEvalMore Then
            ' Same flow as the g.IniEval branch, except that ConfigureMechine is not called and
            ' the previous state written is g.EvalMoreCode.
            If Fennodex_LicEvaluation.iProductCode = Fennodex_LicEvaluation.ProductInfo.Exchange Then
                szID = GetIDFromCFG(szProductName, szVersion)
                frmCode.lblPID.Text = Left(szID, 1) & szID & Right(szID, 1)
            Else
                frmCode.lblPID.Text = GetIDFromCFG(szProductName, szVersion)
            End If
            frmCode.ShowDialog()
            If Fennodex_LicEvaluation.bPasswordOk Then
                If RotatePass(GetIDFromCFG(szProductName, szVersion)) = Fennodex_LicEvaluation.szPassword Then
                    szPrevState = g.EvalMoreCode
                    szState = g.FullCode
                    szStoredProduct = ""
                    szPurchaserName = ""
                    szSerial = ""
                    szPurchaserCompany = ""
                    szTypeInstallation = ""
                    szPurchaserPhone = ""
                    szPurchaserEmail = ""
                    lNumClients = 0
                    lNumSever = ""
                    szPurchaserCountry = ""
                    szPurchaserProvince = ""
                    szPurchaserPostalCode = ""
                    szPurchaserAddress = ""
                    szPresalesContactName = ""
                    ExpSerialNumber = ""
                    szPresalesContactPhone = ""
                    szPresalesContactEmail = ""
                    szCommentaries = ""
                    Exp_SN = ""
                    szNeedSentOut = ""
                    PurSer = ""
                    Fennodex_LicEvaluation.GetORPutLicenseInfo(g.Guion, g.WriteKey, Fennodex_LicEvaluation.gstrConfigFileName, _
                                                        szProductName, szVersion, szPrevState, szState, szStoredProduct, _
                                                        szPurchaserName, szSerial, szPurchaserCompany, szTypeInstallation, _
                                                        szPurchaserPhone, szPurchaserEmail, lNumClients, lNumSever, _
                                                        szPurchaserCountry, szPurchaserProvince, szPurchaserPostalCode, szPurchaserAddress, _
                                                        szPresalesContactName, ExpSerialNumber, szPresalesContactPhone, szPresalesContactEmail, _
                                                        szCommentaries, Exp_SN, szNeedSentOut, PurSer)
                    IsItFirstTime = False
                Else
                    gszStatusMessage = ""
                    Eva_MsgBox(g.InvalidPassword_, g.InvalidPasswordTitle_, MsgBoxStyle.Critical)
                    IsItFirstTime = True
                End If
            Else
                IsItFirstTime = True
            End If
        ElseIf LCase(NewState) = g.IniFull Then
            ' A stored full state needs no dialog.
            IsItFirstTime = False
        End If

' Reached by falling through and by every error jump; the form reference is released on both, and
' an error forces True.
no_read_ini:
        frmCode = Nothing
        If Err.Number > 0 Then
            IsItFirstTime = True
        End If
    End Function
End Class
