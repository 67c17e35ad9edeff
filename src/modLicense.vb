Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports SketchNC.My

Module modLicense

    Public Enum prodCode As Integer
        NCPlot = 4
        StickFont = 5
        StickFontEditor = 6
        SketchNC = 7
    End Enum

    Public Function LicenseRegister(strUserName As String, strUserKey As String) As Boolean
        Dim strKey As String, strEncryptKey As String, chrstr As String
        Dim strCode As String = "", strTmpCode As String = ""
        Dim lngUserID As Integer
        Dim i As Integer

        On Error GoTo ErrHandler

        lngUserID = GetUserID(strUserName)

        strKey = StripKey(strUserKey)
        If DeconstructKey(strKey) And (UserID = lngUserID) Then
            If (PCode = prodCode.SketchNC) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then
                UserName = strUserName
                strKey = Left(strKey, 4) & "-" & Mid(strKey, 5, 4) & "-" & Mid(strKey, 9)
                strCode = strKey & UserName
                ' Create an encryption key as long as the data
                strEncryptKey = GetEncryptKey(GetVolumeSN, VB.Len(strCode))
                ' Next apply the encryption key to the data using XOR
                chrstr = ""
                For i = 1 To VB.Len(strCode)
                    strTmpCode = VB.Hex(VB.AscW(VB.Mid(strCode, i, 1)) Xor VB.AscW(VB.Mid(strEncryptKey, i, 1)))
                    If VB.Len(strTmpCode) = 1 Then strTmpCode = "0" & strTmpCode
                    chrstr = chrstr & VB.LCase(strTmpCode)
                    If i < VB.Len(strCode) Then chrstr = chrstr & " "
                Next

                SaveKeyFile(chrstr)

                chrstr = Space(VB.Len(chrstr))
                strEncryptKey = Space(VB.Len(strEncryptKey))
                strCode = Space(VB.Len(strCode))
                strTmpCode = Space(VB.Len(strTmpCode))

                Registered = True
                TrialActive = False
                KeyError = False

                LicenseRegister = True
            ElseIf (PCode = prodCode.SketchNC) And (MajorVer = My.Application.Info.Version.Major) And (PType = 3) Then
                ' Go through a trial reset

                ' Only process the trial if the previous trial agreement has expired
                If TrialActive Then
                    MsgM = "This trial period is not expired!"
                    MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
                    Exit Function
                End If

                ' See if any trial resets are still allowed
                If TrialResets < 1 Then
                    MsgM = "No more trial resets allowed!"
                    MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
                    Exit Function
                End If

                DaysLeft = 15
                TrialResets = TrialResets - 1
                InstallDate = VB.DateAndTime.Today

                Registered = False
                KeyError = False
                TrialActive = True

                SaveTrialInfo("SketchNC.v1")

                LicenseRegister = True
            End If
        End If

        Exit Function

ErrHandler:
        Dim strMessage = "Error in modLicense::LicenseRegister!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(strMessage)

    End Function

    Public Function LicenseTest(strUserName As String, strUserKey As String) As Boolean
        Dim strKey As String
        Dim PCodeSave As Integer, PTypeSave As Integer, MajorVerSave As Integer, MinorVerSave As Integer
        Dim KeyIDSave As Double, UserIDSave As Double
        Dim lngUserID As Integer

        On Error GoTo ErrHandler

        PCodeSave = PCode
        PTypeSave = PType
        MajorVerSave = MajorVer
        MinorVerSave = MinorVer
        KeyIDSave = KeyID
        UserIDSave = UserID

        lngUserID = GetUserID(strUserName)

        strKey = StripKey(strUserKey)
        If DeconstructKey(strKey) And (UserID = lngUserID) Then
            If (PCode = PCodeSave) And (PType = PTypeSave) And (MajorVer = MajorVerSave) And (MinorVer = MinorVerSave) And (KeyID = KeyIDSave) And (UserID = UserIDSave) Then
                LicenseTest = True
            Else
                PCode = PCodeSave
                PType = PTypeSave
                MajorVer = MajorVerSave
                MinorVer = MinorVerSave
                KeyID = KeyIDSave
                UserID = UserIDSave
                LicenseTest = False
            End If
        Else
            PCode = PCodeSave
            PType = PTypeSave
            MajorVer = MajorVerSave
            MinorVer = MinorVerSave
            KeyID = KeyIDSave
            UserID = UserIDSave
            LicenseTest = False
        End If

        Exit Function

ErrHandler:
        Dim strMessage = "Error in modLicense::LicenseTest!  " & Err.Number & ", " & Err.Description
        AddToErrorLog(strMessage)

    End Function

    ' This function is called to verify whether or not the license is registered
    ' The program can run in 3 modes: evaluation (15-day trial version),
    ' hardware locked or concurrent license
    ' Evaluation mode is already enabled when a key file is not yet found
    Public Sub CheckLicense()
        Dim strKey As String
        Dim chrstr As String, chrstr2 As String
        Dim numChars As Integer, tmpnum As Integer, tmpnum2 As Integer
        Dim DaysSave As Integer

        chrstr = ""
        If File.Exists(LicenseFilePath) Then
            ' Load in contents of key file
            chrstr = File.ReadAllText(LicenseFilePath)
            If VB.Len(chrstr) < 45 Then
                ' Invalid SN key file
                LicenseCheckedOut = False
                File.Delete(LicenseFilePath)
                chrstr = ""
            End If
        End If

        If chrstr <> "" Then

            ' Make sure license file has enough data
            If VB.Len(chrstr) < 45 Then Exit Sub

            ' Calculate the number of characters in the key file
            numChars = CInt((VB.Len(chrstr) + 1) / 3)

            ' Create an encryption key as long as the data
            SNKey = GetEncryptKey(GetVolumeSN, numChars)

            ' Next apply the encryption key to the data using XOR
            chrstr2 = ""
            For tmpnum = 1 To numChars
                tmpnum2 = Base16To10(UCase(VB.Mid(chrstr, (tmpnum * 3) - 2, 2)))
                chrstr2 = chrstr2 & VB.ChrW(tmpnum2 Xor VB.AscW(VB.Mid(SNKey, tmpnum, 1)))
            Next

            SNKey = Space(VB.Len(SNKey))

            ' Get the user name
            UserName = VB.Mid(chrstr2, 15)

            ' Strip off the key added in the beginning
            strKey = StripKey(VB.Left(chrstr2, 14))

            ' Get the user ID from the user name
            Dim lngUserID As Integer = GetUserID(UserName)

            ' Now verify the SN key
            If DeconstructKey(strKey) And (UserID = lngUserID) Then
                If (PCode = prodCode.SketchNC) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then
                    ' Found the valid SN key
                    LicenseFile = chrstr
                    Registered = True
                    strKey = Space(VB.Len(strKey))
                    Exit Sub
                Else
                    LicenseCheckedOut = False
                    File.Delete(LicenseFilePath)
                    chrstr = ""
                End If
            Else
                LicenseCheckedOut = False
                File.Delete(LicenseFilePath)
                chrstr = ""
            End If
            strKey = Space(VB.Len(strKey))
        End If

        If NLMEnabled Then
            FrmNLM.RequestLicense("070100")
            chrstr = FrmNLM.License
            If chrstr <> "" Then

                ' Make sure license file has enough data
                If VB.Len(chrstr) < 45 Then Exit Sub

                ' Calculate the number of characters in the key file
                numChars = CInt((VB.Len(chrstr) + 1) / 3)

                ' Create an encryption key as long as the data
                SNKey = GetEncryptKey(GetVolumeSN, numChars)

                ' Next apply the encryption key to the data using XOR
                chrstr2 = ""
                For tmpnum = 1 To numChars
                    tmpnum2 = Base16To10(UCase(VB.Mid(chrstr, (tmpnum * 3) - 2, 2)))
                    chrstr2 = chrstr2 & VB.ChrW(tmpnum2 Xor VB.AscW(VB.Mid(SNKey, tmpnum, 1)))
                Next

                SNKey = Space(VB.Len(SNKey))

                ' Get the user name
                UserName = VB.Mid(chrstr2, 15)

                ' Strip off the key
                strKey = VB.Left(chrstr2, 14)

                ' Get the user ID from the user name
                Dim lngUserID As Integer = GetUserID(UserName)

                ' Now verify the SN key
                If DeconstructKey(strKey) And (UserID = lngUserID) Then
                    If (PCode = prodCode.SketchNC) And (MajorVer = My.Application.Info.Version.Major) And (PType > 0) And (PType < 3) Then
                        ' Found a valid SN key
                        FrmNLM.SerialNumber = GenerateSerial()
                        ' Indicate that the license is validated, thereby enabling continuing server pings
                        FrmNLM.LicenseValidated(True)
                        LicenseFile = chrstr
                        NetworkLicense = True
                        Registered = True
                        frmMain.tmrServerPing.Enabled = True
                        strKey = Space(VB.Len(strKey))
                        Exit Sub    'OK
                    End If
                Else
                    FrmNLM.LicenseValidated(False)
                End If

                strKey = Space(VB.Len(strKey))

            Else
                FrmNLM.LicenseValidated(False)
            End If

        End If

        ' Finally, check for the trial version of the software
        If CheckTrialLicense("SketchNC.v1") Then
            If GetTrialInfo("SketchNC.v1") Then
                If My.Application.Info.Version.Revision > TrialRevision Then
                    ' The app revision has changed, reset trial
                    GoTo SkipTrialCheck
                End If
                ' Calculate the number of days left
                DaysSave = DaysLeft
                DaysLeft = CInt(VB.DateAndTime.DateDiff(VB.DateInterval.Day, VB.DateAndTime.Today, VB.DateAndTime.DateAdd(VB.DateInterval.Day, 15, InstallDate)))
                If (DaysSave < DaysLeft) Or (DaysSave > 15) Or (DaysLeft > 15) Then
                    ' User is trying to reset the clock on the computer... no go!
                    MsgM = "The system date has been modified since this application was last run!" & vbCrLf
                    MsgM = MsgM & "Please correct the system date and re-start this application"
                    MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
                    Registered = False
                    TrialActive = False
                    KeyError = True
                    Exit Sub
                End If
                If DaysLeft <= 0 Then
                    ' Evaluation period over!
                    TrialActive = False
                    Registered = False
                    KeyError = False
                    SaveTrialInfo("SketchNC.v1")
                Else
                    ' Evaluation period still active!
                    Registered = False
                    TrialActive = True
                    KeyError = False
                    SaveTrialInfo("SketchNC.v1")
                End If
            Else
                ' The user has tampered with the trial file!
                MsgM = "Could not verify the validity of your license information!" & vbCrLf & vbCrLf
                MsgBox(MsgM, MsgBoxStyle.Exclamation, "SketchNC")
                Registered = False
                TrialActive = False
                KeyError = True
            End If
        Else
SkipTrialCheck:
            DaysLeft = 15
            TrialResets = 2
            TrialRevision = My.Application.Info.Version.Revision
            Registered = False
            KeyError = False
            TrialActive = True
            InstallDate = VB.DateAndTime.Today
            SaveTrialInfo("SketchNC.v1")
        End If

    End Sub

End Module
