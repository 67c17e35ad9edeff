' Holds the program's shared global state, constants and startup routine, along with general
' helpers used across the program. Main sets up the layer table and geometry array, creates the
' per-user and common data folders, points the error log into the user folder, and then loads
' default settings, user settings, the G-code output template and fonts, in that order. The other
' routines are independent utilities: mouse and modifier-key masks, registry and form checks, path
' splitting, culture-neutral number formatting, scanning values out of script text, padding,
' sorting, modal dialog wrappers, retried file reads, indexed script stopwatches, registry-backed
' properties and pruning old files. Option Compare Text makes plain string comparisons in this
' module case-insensitive, so tests such as str = "0.0" or iItem <> "" ignore letter case.
Option Compare Text
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Threading
Imports System.Drawing
Imports System.Xml
Imports System.IO
Imports TDxInput
Imports System.Security.Permissions
Imports System.Text.StringBuilder
Imports System.Linq

Module modMain
    Public Const AppT As String = "SketchNC"
    Public Const RegT As String = "SketchNC.v1"
    Public Const RegTLM As String = "SketchNC LM"

    Public BetaVersion As Boolean
    Public AppClosing As Boolean
    Public DriveFreeSpace As Long
    Public StartupCompl As Boolean
    Public ProjectName As String
    Public ProjectEditFlag As Boolean
    Public MouseCurrentX As Single
    Public MouseCurrentY As Single
    Public MouseCurrentPixelX As Integer
    Public MouseCurrentPixelY As Integer
    Public ZeroPt As dPoint
    Public LastSelection As Integer
    Public Const ColorByLayer As Long = -257&
    Public Const ColorByType As Long = -258&
    Public PickedColor As Long
    Public PickedColorValue As Long
    Public FindText As String
    Public fOptions As RichTextBoxFinds
    Public LastFind As Integer
    ''' <summary>
    ''' Bit flags that KeyStates and ButtonStates add together into one integer, so each modifier or
    ''' button can be tested with And. For example, Shift plus Ctrl gives 1 + 2 = 3.
    ''' </summary>
    Public Const vbShiftMask As Integer = &H1
    Public Const vbCtrlMask As Integer = &H2
    Public Const vbAltMask As Integer = &H4
    Public Const vbLeftButton As Integer = &H1
    Public Const vbRightButton As Integer = &H2
    Public Const vbMiddleButton As Integer = &H4
    Public ReplaceInProgress As Boolean
    ''' <summary>
    ''' Win32 call: a nonzero window handle suspends drawing of that window, and passing 0 lets
    ''' drawing resume.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hWnd As Integer) As Integer
    Public gFile() As GeometryEntity
    Public tFile() As GeometryEntity
    Public ActiveLayer As Integer
    Public OSnapType As Snaps

    Enum CallbackActionType
        Refresh = 1
        Resize = 2
        Open_Recent_File = 3
    End Enum

    Enum WindowSnapEnum
        None = 0
        Left = 1
        Right = 2
        Float = 3
    End Enum

    Public AppVer As String = "SketchNC"
    Public AppPath As String = ""
    Public errLogFile As String = ""
    Public myComputerName As String = ""
    Public myAppVersion As String = ""
    Public DataFolderRoot As String = "" ' under c:\users\name\appdata\Roaming
    Public DataFolderUser As String = "" ' under Roaming\EvnoLio Software
    Public CommonFolderRoot As String = ""
    Public CommonFolderUser As String = ""
    Public CancelOperation As Boolean = False
    Public myDataFolder As String = "C:\EvnoLio Software LLC\SketchNC v1"
    ' The license manager's address, as FrmNLMSetup saves it.
    Public LicenseManagerIP As String = GetSetting(RegTLM, "Settings", "License Manager IP", "")
    ''' <summary>
    ''' Declared with an upper bound of 30, so the array has 31 slots, indexed 0 to 30.
    ''' </summary>
    Public RecentFiles(30) As String  ' list of file names for "Recent Files" menu
    Public vF As String = "###0.0###" ' number format for screen displays
    Public pVF As String = "#####0.0##########" ' number format for data entry
    ''' <summary>
    ''' Each image is built once from the embedded icon resources when the module initializes, and
    ''' the same instance is then shared wherever it is referenced.
    ''' </summary>
    Public ReadOnly ICOLogo As Image = My.Resources.Logo.ToBitmap()
    Public ReadOnly ICOChecked As Image = My.Resources.check_box.ToBitmap()
    Public ReadOnly ICOUnChecked As Image = My.Resources.uncheck_box.ToBitmap()
    Public ReadOnly ICOStart As Image = My.Resources.start.ToBitmap()
    Public ReadOnly ICOStop As Image = My.Resources._stop.ToBitmap()
    Public ReadOnly ICOInfo As Image = My.Resources.info.ToBitmap()
    Public ReadOnly ICOQuestion As Image = My.Resources.question.ToBitmap()
    Public ReadOnly ICOExclamation As Image = My.Resources.exclamation.ToBitmap()
    Public _EOL As String = Environment.NewLine
    ''' <summary>
    ''' Read once when the module initializes. RegionalFormat compares against this value to turn
    ''' locale output into '.'-separated text, so a culture change made after startup is not
    ''' reflected.
    ''' </summary>
    Public _DP As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator ' '.' or ','
    Const Base16st As String = "0123456789ABCDEF"

    ''' <summary>
    ''' Every element in use must already hold a Stopwatch, because the timer routines below call
    ''' its members directly after their bounds check.
    ''' </summary>
    Public scriptTimer() As Diagnostics.Stopwatch ' script timer storage elements (index 1 and up)

    Public MsgM As String ' document-defined response buttons for MsgReply
    Public MsgR As Integer ' result of MsgReply for Message_Ask()
    Public PopupMessage As String

    '--- macro editing ---
    Public strFindScriptName As String
    Public strLastFind As Integer
    Public bReplaceInProgress As Boolean
    Public rtFindOptions As RichTextBoxFinds

    Public Const AlphaString As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Public Const _NUL As String = ChrW(0)
    Public Const _SOH As String = ChrW(1)
    Public Const _STX As String = ChrW(2)
    Public Const _ETX As String = ChrW(3)
    Public Const _EOT As String = ChrW(4)
    Public Const _ENQ As String = ChrW(5)
    Public Const _ACK As String = ChrW(6)
    Public Const _TAB As String = vbTab
    Public Const _LF As String = vbLf
    Public Const _CR As String = vbCr
    Public Const _XON As String = ChrW(17)
    Public Const _DC2 As String = ChrW(18)
    Public Const _XOFF As String = ChrW(19)
    Public Const _DC4 As String = ChrW(20)
    Public Const _NAK As String = ChrW(21)
    Public Const _ETB As String = ChrW(23)
    Public Const _SPC As String = " "
    Public Const _QS As String = """"
    Public Const _CRLF As String = vbCrLf

    ''' <summary>
    ''' Startup sequence. The folder variables must be set before errLogFile and the settings
    ''' loaders use them. Until errLogFile is assigned, AddToErrorLog writes to an empty path, and
    ''' File.AppendAllText throws and is swallowed there.
    ''' </summary>
    Public Sub Main()
        Dim tStr As String
        ' system variables
        BetaVersion = False

        ' gFile starts with a single element, and the layer table starts with one enabled black
        ' layer named "Default", which becomes the active layer 0.
        ReDim gFile(0)
        ReDim DXFLayers(0) ' initialize the layer table
        DXFLayers(0).Name = "Default"
        DXFLayers(0).Enable = True
        DXFLayers(0).Color = ColorToLong(Color.Black)
        ActiveLayer = 0
        DataFolderRoot = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\EvnoLio Software"
        ' The per-user folder carries the minor version padded to two digits, so minor 3 gives
        ' "...\SketchNC v1.03". The common folder uses only the major number, so every minor
        ' release shares it.
        DataFolderUser = DataFolderRoot & "\SketchNC v1." & Format(My.Application.Info.Version.Minor, "00")
        CommonFolderRoot = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolderOption.None) & "\EvnoLio Software"
        CommonFolderUser = CommonFolderRoot & "\SketchNC v" & Format(My.Application.Info.Version.Major, "#0")
        ' Each level is created separately when it is missing, root first.
        ' Directory.CreateDirectory also succeeds when the folder already exists.
        If Not Directory.Exists(DataFolderRoot) Then _
            Directory.CreateDirectory(DataFolderRoot)
        If Not Directory.Exists(DataFolderUser) Then _
            Directory.CreateDirectory(DataFolderUser)
        If Not Directory.Exists(CommonFolderRoot) Then _
            Directory.CreateDirectory(CommonFolderRoot)
        If Not Directory.Exists(CommonFolderUser) Then _
            Directory.CreateDirectory(CommonFolderUser)
        myDataFolder = DataFolderUser

        errLogFile = myDataFolder & "\SketchNC Error Log.txt"

        ' check for beta version and display notice
        If BetaVersion Then
            ' The notice appears only when BetaVersion is True and the stored "BETA Message" flag
            ' is still "0" (CBool gives False). Any nonzero stored value suppresses it.
            If CBool(GetSetting(RegT, "Startup", "BETA Message", "0")) = False Then
                frmBetaMessage.ShowDialog() ' display beta notice
            End If
        End If

        ' default configuration settings for initial loading or after a reset
        GetDefaultSettings()

        ' default configuration settings
        GetDefault3DconnexionSettings()

        ' user configuration settings
        LoadProgramSettings()

        tStr = myDataFolder & "\Default G-Code Output Settings.ini"
        ' The G-code output template is imported only when the file exists in the user data
        ' folder. Otherwise PosT keeps whatever values it already holds.
        If File.Exists(tStr) Then
            ImportGCodeSettings(tStr, PosT) ' (template settings for Export command)
        End If

        GetFontList()
        LoadCharacters(AppPath & "\Fonts\default.chr")

    End Sub

    ''' <summary>
    ''' Each If compares e.Button for exact equality with a single button, and the three values are
    ''' distinct, so at most one bit is set. For example, a right click returns 2 with only RClick
    ''' True, and a button outside the three returns 0 with all flags False.
    ''' </summary>
    Public Function ButtonStates(ByVal e As System.Windows.Forms.MouseEventArgs, ByRef LClick As Boolean, ByRef MClick As Boolean, ByRef RClick As Boolean) As Integer
        Dim tmp As Integer

        tmp = 0
        If e.Button = MouseButtons.Left Then
            tmp = vbLeftButton
        End If
        If e.Button = MouseButtons.Middle Then
            tmp = tmp + vbMiddleButton
        End If
        If e.Button = MouseButtons.Right Then
            tmp = tmp + vbRightButton
        End If
        LClick = CBool(tmp And vbLeftButton)
        MClick = CBool(tmp And vbMiddleButton)
        RClick = CBool(tmp And vbRightButton)
        ButtonStates = tmp
    End Function

    ''' <summary>
    ''' Reads Control.ModifierKeys at the moment of the call rather than from any event. Shift with
    ''' Alt gives 1 + 4 = 5 and sets KeyShift and KeyAlt.
    ''' </summary>
    Public Function KeyStates(ByRef KeyShift As Boolean, ByRef KeyCtrl As Boolean, ByRef KeyAlt As Boolean) As Integer
        Dim tmp As Integer

        tmp = 0
        KeyShift = CBool(Control.ModifierKeys And Keys.Shift)
        KeyCtrl = CBool(Control.ModifierKeys And Keys.Control)
        KeyAlt = CBool(Control.ModifierKeys And Keys.Alt)
        If KeyShift Then tmp = tmp + vbShiftMask
        If KeyCtrl Then tmp = tmp + vbCtrlMask
        If KeyAlt Then tmp = tmp + vbAltMask
        KeyStates = tmp
    End Function

    ''' <summary>
    ''' Busy-waits while pumping the message queue, so the UI stays responsive during the pause. The
    ''' body runs at least once, even when iTimeout is 0. The wait ends early when AppClosing
    ''' becomes True.
    ''' </summary>
    Public Sub Dwell(iTimeout)
        Dim startT As New Stopwatch
        startT.Start()
        Do
            Application.DoEvents()
            If AppClosing Then Exit Sub
        Loop While startT.ElapsedMilliseconds < iTimeout
    End Sub
    Public Function RegSettingExists(ByVal strAppName As String, ByVal strSection As String, ByVal strKeyName As String) As Boolean
        ' returns True if the specific key is stored in the Registry
        Dim allKeys(,) As String
        Dim ub1 As Integer
        Dim strKeyUpper As String

        ' GetAllSettings returns Nothing when the section does not exist, which is why the loop is
        ' guarded. Column 0 of each row holds the key name, and both sides are upper-cased before
        ' comparing.
        allKeys = GetAllSettings(strAppName, strSection)
        strKeyUpper = strKeyName.ToUpper
        If Not IsNothing(allKeys) Then
            ub1 = UBound(allKeys, 1)
            For k = 0 To ub1
                If strKeyUpper = allKeys(k, 0).ToUpper Then Return True
            Next k
        End If
        Return False
    End Function

    ''' <summary>
    ''' Matches by Form.Name, not by instance, so any open form with the same name counts as loaded,
    ''' even a different object.
    ''' </summary>
    Public Function IsFormLoaded(ByVal frm As Form) As Boolean

        For Each f As Form In Application.OpenForms
            If f.Name.ToUpper = frm.Name.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Sub ShowForm(ByVal frm As Form)
        If IsFormLoaded(frm) Then
            If frm.WindowState = FormWindowState.Minimized Then
                frm.WindowState = FormWindowState.Normal
            Else
                ' Setting TopMost on and then off again raises an already-open, non-minimized form
                ' to the front without leaving it permanently on top.
                frm.TopMost = True
                frm.TopMost = False
            End If
        Else
            frm.Show()
        End If
    End Sub


    Public Sub ShellFile(ByVal SFile As String, Optional ByVal sArgs As String = "")
        ' With On Error Resume Next, a missing file or a failed launch is silently ignored and the
        ' caller gets no indication.
        On Error Resume Next
        Dim p As New Process
        With p
            .StartInfo.UseShellExecute = True
            .StartInfo.Arguments = sArgs
            ' The working directory is the folder part of SFile. A bare file name with no
            ' separator gives "", which leaves the working directory unset.
            .StartInfo.WorkingDirectory = GetFilePath(SFile)
            .StartInfo.CreateNoWindow = False
            .StartInfo.FileName = SFile

            .Start()
        End With
    End Sub

    Public Sub AddToErrorLog(iString As String)
        Try
            ' Each entry is the current date and time in the current culture's format, then " --
            ' ", the message and CRLF. Any write failure is discarded, so logging can never raise
            ' an error in the caller.
            File.AppendAllText(errLogFile, Now() & " -- " & iString & vbCrLf)
        Catch ex As Exception
            ' ignore failure
        End Try
    End Sub

    Public Function SpaceNavigatorPluggedIn() As Boolean
        ' Any failure to construct TDxInfo, for example when the TDxInput library or its device
        ' support is unavailable, jumps to L0 and reports False.
        On Error GoTo L0
        ' See if it can create an instance of the 3dconnexion sensor
        Dim tdx As TDxInfo = New TDxInfo
        SpaceNavigatorPluggedIn = True
        Exit Function
L0:
        SpaceNavigatorPluggedIn = False
        Exit Function
    End Function

    ''' <summary>
    ''' Serial (UUID) of the volume the program runs from, as findmnt reports it; "" where none is reported.
    ''' </summary>
    Public Function GetVolumeSN() As String
        Try
            ' Runs findmnt with stdout redirected. The output is read to the end before
            ' WaitForExit so the child process cannot block on a full output pipe. Any exception,
            ' such as the tool being absent, yields "".
            Dim p As Process = Process.Start(New ProcessStartInfo("findmnt", "-n -o UUID -T """ & AppPath & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            GetVolumeSN = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
        Catch ex As Exception
            GetVolumeSN = ""
        End Try
    End Function

    Public Sub MakeFolder(iFolder As String)
        If Not Directory.Exists(iFolder) Then Directory.CreateDirectory(iFolder)
    End Sub

    ' opens a dialog for the user to specify a folder not previously defined
    Public Function BrowseForFolder(strTitle As String) As String

        Dim fldr As New FolderBrowserDialog()
        Dim ret As DialogResult

        fldr.Description = strTitle
        fldr.ShowNewFolderButton = True
        ret = fldr.ShowDialog()
        If ret = DialogResult.OK Then
            Return fldr.SelectedPath
        Else
            Return ""
        End If

    End Function

    ' fix the file extension of a given file name
    Public Function ChangeFileExtension(ByVal srcPath As String, ByVal newExt As String) As String
        Dim i As Integer

        ' InStrRev returns a 1-based position, or 0 when there is no dot. For "a.txt" with "dxf",
        ' i = 2, and Left keeps "a." to give "a.dxf". A name ending in "." such as "a." also gives
        ' "a.dxf". A name with no dot is returned unchanged, so newExt should be given without a
        ' leading dot.
        i = InStrRev(srcPath, ".", -1, CompareMethod.Text)
        If i > 0 Then
            If i < Len(srcPath) Then
                Return Left(srcPath, i) & newExt
            Else
                Return srcPath & newExt
            End If
        Else
            Return srcPath
        End If
    End Function

    ' extract the file extension of a given file name
    ' input: full file path
    Public Function GetFileExtension(ByVal SrcPath As String) As String
        Dim i As Integer
        i = InStrRev(SrcPath, ".", -1, CompareMethod.Text)
        ' Returns the text after the last dot without the dot: "part.dxf" gives "dxf". It returns
        ' "" when there is no dot or the dot is the last character.
        If i > 0 And i < Len(SrcPath) Then
            Return SrcPath.Substring(i)
        Else
            Return ""
        End If
    End Function

    Public Function GetFilePath(ByVal SrcPath As String) As String
        Dim i As Integer
        ' The last separator, "\" or "/" (the paths Mono gives).
        i = Math.Max(InStrRev(SrcPath, "\", -1, CompareMethod.Text), InStrRev(SrcPath, "/", -1, CompareMethod.Text))
        ' i is 1-based, so Substring(0, i - 1) keeps everything before the separator: "C:\a\b.txt"
        ' has its last "\" at 5 and gives "C:\a". A path with no separator, or one whose only
        ' separator is the first character, gives "".
        If i > 1 Then
            Return SrcPath.Substring(0, i - 1)
        Else
            Return ""
        End If
    End Function

    Public Function GetFileName(ByVal SrcPath As String) As String
        Dim i As Integer
        ' The last separator, "\" or "/" (the paths Mono gives).
        i = Math.Max(InStrRev(SrcPath, "\", -1, CompareMethod.Text), InStrRev(SrcPath, "/", -1, CompareMethod.Text))
        ' "C:\a\b.txt" gives "b.txt". With no separator, or when the path ends in a separator, the
        ' whole input is returned unchanged.
        If i > 0 And i < Len(SrcPath) Then
            Return SrcPath.Substring(i)
        Else
            Return SrcPath
        End If
    End Function

    Public Function RegionalFormat(ByVal dblVal As Double, Optional ByVal fmtStr As String = "") As String
        ' replace decimal separator with '.' in case of different regional setting
        Dim str As String

        ' Without a format, the Double is converted using the current culture, and any ','
        ' separator is swapped for '.', so 1.5 becomes "1.5" in every locale. This branch skips
        ' the zero and trailing-dot trimming below.
        If fmtStr = "" Then
            If _DP = "." Then
                str = dblVal
            Else ' need to convert to '.' decimal display
                str = Strings.Replace(dblVal, _DP, ".")
            End If
        Else ' is string formatting
            If _DP = "." Then
                str = Format(dblVal, fmtStr)
            Else ' need to convert to '.' decimal display
                str = Strings.Replace(Format(dblVal, fmtStr), _DP, ".")
            End If
            ' don't display any zero values
            If str = "0.0" Then Return "0"
            ' just display the integer part is fractional part is zero
            If Len(str) > 1 Then
                ' Formats whose fractional part is optional can leave a bare separator. For
                ' example, "#.##" applied to 2 gives "2.", which is trimmed to "2".
                If Right(str, 1) = "." Then
                    str = Left(str, Len(str) - 1)
                End If
            End If
        End If
        Return str
    End Function

    Public Function GetValue(ast As String, ByRef Lp As Integer) As Double
        Dim tmp As String, t As String, i As Integer

        tmp = ""
        ' Returns 0 and leaves Lp unchanged when Lp is outside 1..Len(ast).
        If Lp < 1 Or Lp > Len(ast) Then Return 0 ' bad data
        ' Skips leading characters that are not part of a number, collects the first run of
        ' digits, signs, '.' and 'E', and stops at the first character outside that set. Lp is
        ' left on the stopping character, or at Len + 1 at the end. Example: "X-12.5Y3" from Lp 1
        ' skips X, collects "-12.5", sets Lp to 7 and returns -12.5. Upper-casing lets 'e' count
        ' as an exponent, and Val reads the text with '.' as the separator whatever the locale.
        For i = Lp To Len(ast)
            t = Mid(ast, i, 1).ToUpper()
            If InStr(1, "0123456789-+.E", t, CompareMethod.Text) > 0 Then
                tmp = tmp + t
            Else
                If tmp <> "" Then Exit For
            End If
        Next i
        Lp = i
        Return Val(tmp)
    End Function

    ''' <summary>
    ''' Same scan as GetValue, but without exponent letters and returning the collected text. Bad Lp
    ''' gives "0", while a valid Lp with no number after it gives "".
    ''' </summary>
    Public Function GetValueAsString(ast As String, ByRef Lp As Integer) As String
        Dim tmp As String, t As String, i As Integer

        tmp = ""
        If Lp < 1 Or Lp > Len(ast) Then Return "0" ' bad data
        For i = Lp To Len(ast)
            t = Mid(ast, i, 1)
            If InStr(1, "0123456789-+.", t, CompareMethod.Text) > 0 Then
                tmp = tmp + t
            Else
                If tmp <> "" Then Exit For
            End If
        Next i
        Lp = i
        Return tmp
    End Function

    ' vPtr points to the first location in the script to start looking for a valid value
    ' This routine will extract that data value and set the pointer to the first non-digit
    ' (a floating point number also qualifies)
    Public Function GetDblValue(iString As String, ByRef iPtr As Integer, Optional iDigitsOnly As Boolean = False) As Double
        Dim tmp As String, iChar As String, iValidChars As String
        Dim i As Integer

        ' Unlike GetValue, this moves iPtr inside the loop and does not range-check it. iPtr ends
        ' on the first character after the number, or at Len + 1. With iDigitsOnly set, signs and
        ' '.' end the scan, so "12.5" yields 12 with iPtr on the '.'.
        tmp = ""
        iValidChars = "0123456789-+."
        If iDigitsOnly Then _
            iValidChars = "0123456789"
        Do While iPtr <= Len(iString)
            iChar = Mid(iString, iPtr, 1)
            If InStr(iValidChars, iChar, CompareMethod.Text) Then
                tmp = tmp + iChar
            Else
                If tmp <> "" Then Exit Do
            End If
            iPtr = iPtr + 1
        Loop
        ' Val of an empty string is 0, so input with no number returns 0 and leaves iPtr past the
        ' end.
        Return Val(tmp)
    End Function

    ' vPtr points to the first location in the script to start looking for a valid string
    ' This routine will extract that string value and set the pointer to the first non-digit
    Public Function GetString(iString As String, ByRef Lp As Integer) As String
        Dim tmp As String, t As String, i As Integer
        tmp = ""
        If Lp < 1 Or Lp > iString.Length Then Return "" ' bad data
        For i = Lp To iString.Length
            t = Mid(iString, i, 1)
            ' Collects a run of letters and spaces; CompareMethod.Text also admits lower case.
            ' Example: "12ab c3" from Lp 1 skips "12", returns "ab c" and leaves Lp at 7, on the
            ' '3'. Leading spaces at Lp are kept as part of the result.
            If InStr(AlphaString & " ", t, CompareMethod.Text) <> 0 Then
                tmp = tmp + t
            Else
                If tmp <> "" Then Exit For
            End If
        Next i
        Lp = i
        Return tmp
    End Function

    Public Function GetFont(ByVal FontName As String, ByVal FontSize As Integer, ByVal IsBold As Boolean, ByVal IsItalic As Boolean) As Font
        Dim fnt As Font

        ' Maps the two flags onto FontStyle, combining Bold and Italic with Or when both are set.
        If IsBold And Not IsItalic Then
            fnt = New Font(FontName, FontSize, FontStyle.Bold)
        ElseIf Not IsBold And IsItalic Then
            fnt = New Font(FontName, FontSize, FontStyle.Italic)
        ElseIf IsBold And IsItalic Then
            fnt = New Font(FontName, FontSize, FontStyle.Bold Or FontStyle.Italic)
        Else
            fnt = New Font(FontName, FontSize, FontStyle.Regular)
        End If
        Return fnt
    End Function

    Public Sub TimerEnable(ByRef iTimer As System.Windows.Forms.Timer, iInterval As Integer)
        ' Disabling before changing the interval and re-enabling restarts the countdown from the
        ' new interval, even when the timer was already running.
        iTimer.Enabled = False
        iTimer.Interval = iInterval
        iTimer.Enabled = True
    End Sub

    ' pad the end of the string with a single character to the specified length
    Public Function PadStringAfter(iString As String, iLength As Integer, padChar As String) As String
        Dim i As Integer
        Dim temp As String
        ' A Nothing input is treated as "". Inputs already at or beyond iLength are returned
        ' unchanged, never truncated. StrDup repeats only the first character of padChar, so ("7",
        ' 3, "0") gives "700".
        If IsNothing(iString) Then iString = ""
        i = iLength - iString.Length
        temp = iString
        If i > 0 Then
            temp = temp + StrDup(i, padChar)
        End If
        PadStringAfter = temp
    End Function

    ' pad the beginning of the string with a single character to the specified length
    Public Function PadStringBefore(iString As String, iLength As Integer, padChar As String) As String
        Dim i As Integer
        Dim temp As String
        ' Same rules as PadStringAfter, with the padding on the left: ("7", 3, "0") gives "007".
        If IsNothing(iString) Then iString = ""
        i = iLength - iString.Length
        temp = iString
        If i > 0 Then
            temp = StrDup(i, padChar) + temp
        End If
        PadStringBefore = temp
    End Function

    Public Function CenterString(iString As String, iLength As Integer, padChar As String) As String
        Dim i As Integer
        Dim temp As String
        ' The left side gets half the gap, rounded down, and the right side gets the rest. For
        ' example, ("ab", 7, "*") has a gap of 5 and gives "**ab***". A gap of 1 or less leaves
        ' the string as it is.
        i = iLength - iString.Length
        temp = iString
        If i > 1 Then
            temp = StrDup(i \ 2, padChar) + iString
            If temp.Length < iLength Then temp = temp + StrDup(iLength - temp.Length, padChar)
        End If
        CenterString = temp
    End Function

    Public Function IsValidIP(strIP As String) As Boolean
        Dim sa() As String

        sa = Split(strIP, ".")
        If Not sa.Length = 4 Then Return False
        For i As Integer = 0 To 3
            If Not CheckValue(sa(i)) Then Return False
            If Val(sa(i)) < 0 Then Return False
            If Val(sa(i)) > 255 Then Return False
        Next
        Return True
    End Function

    Public Function CheckValue(ByVal iString As String) As Boolean
        Dim tstr As String
        ' True only when every character is a decimal digit, so a sign, space or decimal point
        ' makes it False.
        For i = 1 To Len(iString)
            tstr = Mid(iString, i, 1)
            If InStr("0123456789", tstr, CompareMethod.Text) = 0 Then Return False
        Next i
        Return True
    End Function

    Public Sub PopulateComboBox(ByRef comboBox As ComboBox, strItems() As String)

        ' Empty entries are skipped. The first item is selected whenever at least one was added.
        comboBox.Items.Clear()
        For Each iItem In strItems
            If iItem <> "" Then
                comboBox.Items.Add(iItem)
            End If
        Next
        If comboBox.Items.Count > 0 Then
            comboBox.SelectedIndex = 0
        End If
    End Sub

    Public Sub SelectComboItem(ByRef comboBox As ComboBox, strItem As String)
        Dim s As String, iCount As Integer

        If comboBox.Items.Count = 0 Then Exit Sub

        iCount = comboBox.Items.Count
        ' Selects the first item whose text contains strItem, ignoring case: with items "Inch" and
        ' "Metric", "met" selects index 1. When nothing matches, it falls back to index 0.
        For i = 1 To iCount
            s = comboBox.GetItemText(comboBox.Items.Item(i - 1))
            If InStr(s, strItem, CompareMethod.Text) Then
                comboBox.SelectedIndex = i - 1
                Exit Sub
            End If
        Next i
        ' if you get here, set list to default item
        comboBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Bubble sort over indexes 1 to UBound only, so element 0 is never compared or moved, which
    ''' suits 1-based lists. Passes repeat until one makes no swap. CompareStrings returns False for
    ''' equal strings, so equal neighbours never swap and the loop ends.
    ''' </summary>
    Public Sub SortStringArray(ByRef vAry() As String, bSortOrder As Boolean)
        Dim bSort As Boolean
        Dim holdStr As String
        Do
            bSort = False
            For i = 1 To UBound(vAry) - 1
                If bSortOrder = True Then ' sorting in ascending order
                    If CompareStrings(vAry(i + 1), vAry(i)) Then
                        holdStr = vAry(i)
                        vAry(i) = vAry(i + 1)
                        vAry(i + 1) = holdStr
                        bSort = True
                    End If
                Else ' sorting in descending order
                    If CompareStrings(vAry(i), vAry(i + 1)) Then
                        holdStr = vAry(i)
                        vAry(i) = vAry(i + 1)
                        vAry(i + 1) = holdStr
                        bSort = True
                    End If
                End If
            Next i
            If Not bSort Then Exit Do  ' nothing to sort - we are done
        Loop


    End Sub

    ''' <summary>
    ''' Compares character by character using upper-cased character codes. When one string is a
    ''' prefix of the other, the shorter one counts as smaller: "ab" against "ABC" returns True.
    ''' Equal strings of the same length return False.
    ''' </summary>
    Private Function CompareStrings(String1 As String, String2 As String) As Boolean
        Dim i As Integer, c1 As Integer, c2 As Integer

        ' case insensitive sort - returns true if String1 < String 2
        If Len(String1) < Len(String2) Then
            For i = 1 To Len(String1)
                c1 = AscW(UCase(Mid(String1, i, 1)))
                c2 = AscW(UCase(Mid(String2, i, 1)))
                If c1 < c2 Then Return True
                If c2 < c1 Then Return False
            Next i
            Return True
        ElseIf Len(String2) < Len(String1) Then
            For i = 1 To Len(String2)
                c1 = AscW(UCase(Mid(String1, i, 1)))
                c2 = AscW(UCase(Mid(String2, i, 1)))
                If c1 < c2 Then Return True
                If c2 < c1 Then Return False
            Next i
            Return False
        Else
            For i = 1 To Len(String1)
                c1 = AscW(UCase(Mid(String1, i, 1)))
                c2 = AscW(UCase(Mid(String2, i, 1)))
                If c1 < c2 Then Return True
                If c2 < c1 Then Return False
            Next i
            Return False
        End If
    End Function

    Public Sub SortStringsByLength(ByRef vAry() As String, bSortOrder As Boolean)
        Dim bSort As Boolean
        Dim holdStr As String
        Do
            bSort = False
            ' Unlike SortStringArray, this starts at index 0. The strict length comparison leaves
            ' equal-length strings in their original relative order, and it guarantees a pass with
            ' no swaps that ends the loop. Every element must be non-Nothing, because .Length is
            ' read directly.
            For i = 0 To UBound(vAry) - 1
                If bSortOrder = True Then ' sorting in ascending order
                    If vAry(i + 1).Length < vAry(i).Length Then
                        holdStr = vAry(i)
                        vAry(i) = vAry(i + 1)
                        vAry(i + 1) = holdStr
                        bSort = True
                    End If
                Else ' sorting in descending order
                    If vAry(i + 1).Length > vAry(i).Length Then
                        holdStr = vAry(i)
                        vAry(i) = vAry(i + 1)
                        vAry(i + 1) = holdStr
                        bSort = True
                    End If
                End If
            Next i
            If Not bSort Then Exit Do  ' nothing to sort - we are done
        Loop
    End Sub

    Public Function MyInputBox(strPrompt As String, strTitle As String, strDefaultVal As String, startPosition As FormStartPosition, Optional iTimeout As Integer = 60000) As String
        ' Uses the form's default instance, so Response is read from the same object after the
        ' dialog closes. Setting x to Nothing drops only the local reference.
        Dim x As frmInputBox = My.Forms.frmInputBox

        x.PromptMessage = strPrompt
        x.TitleMessage = strTitle
        x.DefaultValue = strDefaultVal
        x.Timeout = iTimeout
        ' CenterParent centres the box on frmMain, Manual restores its saved position, and any
        ' other start position leaves the form where it is.
        Select Case startPosition
            Case FormStartPosition.CenterScreen
                FormCenterOnScreen(My.Forms.frmInputBox)
            Case FormStartPosition.CenterParent
                FormCenterOnForm(My.Forms.frmMain, My.Forms.frmInputBox)
            Case FormStartPosition.Manual
                RestoreFormPosition(My.Forms.frmInputBox)
            Case Else
        End Select

        x.ShowDialog() ' display the popup
        x = Nothing
        Return My.Forms.frmInputBox.Response
    End Function

    Public Function MyMsgBox(strPrompt As String, Buttons As Microsoft.VisualBasic.MsgBoxStyle, strTitle As String, startPosition As FormStartPosition, Optional iTimeout As Integer = 60000) As Microsoft.VisualBasic.MsgBoxResult
        ' Same pattern as MyInputBox, with the MsgBoxStyle buttons passed through and a
        ' MsgBoxResult read back from the default instance.
        Dim x As frmMsgBox = My.Forms.frmMsgBox

        x.PromptMessage = strPrompt
        x.TitleMessage = strTitle
        x.Buttons = Buttons
        x.Timeout = iTimeout
        Select Case startPosition
            Case FormStartPosition.CenterScreen
                FormCenterOnScreen(My.Forms.frmMsgBox)
            Case FormStartPosition.CenterParent
                FormCenterOnForm(My.Forms.frmMain, My.Forms.frmMsgBox)
            Case FormStartPosition.Manual
                RestoreFormPosition(My.Forms.frmMsgBox)
            Case Else
        End Select

        x.ShowDialog() ' display the popup
        x = Nothing
        Return My.Forms.frmMsgBox.Response
    End Function

    ' This is a work-around because a selection of letters in a FileOpen Dialog box leaves a lock on the file
    ' The second typically fails and causes an unwanted error.  This routine does not stop exceptions like this, but
    ' executes the file read as often as necessary for the first successful read.
    Public Function MyFileReadAllText(strPath As String) As String
        Dim strContents As String = ""
        Dim iCount As Integer = 0
        ' A missing file returns "" at once without retrying. Each failed read adds 1 to iCount
        ' and waits 25 ms. After the fifth failure it gives up and returns "", so the worst case
        ' is five attempts and about 100 ms of sleeping.
        Do
            Try
                If IO.File.Exists(strPath) Then
                    strContents = IO.File.ReadAllText(strPath)
                End If
                Exit Do
            Catch ex As Exception
                iCount += 1
            End Try
            If iCount > 4 Then Exit Do
            Thread.Sleep(25)
        Loop
        Return strContents
    End Function

#Region "Script Timers"

    Public Function MyTimerValue(index) As Object
        ' Indexes outside 1..UBound(scriptTimer) return 0. Otherwise the elapsed time is returned
        ' in seconds, so 1500 ms gives 1.5.
        If (index < 1) Or (index > UBound(scriptTimer)) Then Return 0
        Return scriptTimer(index).ElapsedMilliseconds / 1000
    End Function

    Public Sub MyTimerStart(index)
        If (index < 1) Or (index > UBound(scriptTimer)) Then Exit Sub
        ' Starting a timer that is already running restarts it from zero. A paused timer continues
        ' from its elapsed time, because Start does not clear it.
        If scriptTimer(index).IsRunning Then
            scriptTimer(index).Restart()
        Else
            scriptTimer(index).Start()
        End If
    End Sub

    Public Sub MyTimerStop(index)
        If (index < 1) Or (index > UBound(scriptTimer)) Then Exit Sub
        ' Reset both stops the timer and clears its elapsed time. MyTimerResume and
        ' MyTimerIsPaused use that cleared time to tell stopped apart from paused.
        scriptTimer(index).Reset()
    End Sub

    Public Sub MyTimerPause(index)
        If (index < 1) Or (index > UBound(scriptTimer)) Then Exit Sub
        If scriptTimer(index).IsRunning Then
            ' Stop keeps the elapsed time, which marks the timer as paused rather than stopped.
            scriptTimer(index).Stop()
        End If
    End Sub

    Public Sub MyTimerResume(index)
        If (index < 1) Or (index > UBound(scriptTimer)) Then Exit Sub
        If Not scriptTimer(index).IsRunning Then
            ' Only a paused timer, one with elapsed time above zero, is resumed. A timer that was
            ' stopped, or never started, stays idle.
            If scriptTimer(index).ElapsedMilliseconds > 0 Then
                scriptTimer(index).Start()
            End If
        End If
    End Sub

    Public Function MyTimerIsRunning(index) As Boolean
        If (index < 1) Or (index > UBound(scriptTimer)) Then Return False
        Return scriptTimer(index).IsRunning
    End Function

    Public Function MyTimerIsPaused(index) As Boolean
        If (index < 1) Or (index > UBound(scriptTimer)) Then Return False
        ' Paused means not running but with time already accumulated. A reset or never-started
        ' timer reports False.
        Return (Not scriptTimer(index).IsRunning) And (scriptTimer(index).ElapsedMilliseconds > 0)
    End Function

#End Region

    Public Property VariableDisplayStayOnTop() As Boolean
        Get ' topmost display condition - initial value = true
            ' The setting is stored as text. The default "-1" gives Val of -1, which is not 0, so
            ' the property is True until a 0 is saved.
            VariableDisplayStayOnTop = Not (Val(GetSetting(RegT, "General", "Script Variable Display Topmost", "-1")) = 0)
        End Get
        Set(value As Boolean)
            ' CLng turns True into -1 and False into 0, so the stored text reads back correctly
            ' through the Val test in Get.
            SaveSetting(RegT, "General", "Script Variable Display Topmost", CStr(CLng(value)))
        End Set
    End Property

    Public Property TimerDisplayStayOnTop() As Boolean
        Get ' topmost display condition - initial value = true
            TimerDisplayStayOnTop = Not (Val(GetSetting(RegT, "General", "Script Timer Display Topmost", "-1")) = 0)
        End Get
        Set(value As Boolean)
            SaveSetting(RegT, "General", "Script Timer Display Topmost", CStr(CLng(value)))
        End Set
    End Property

    Public Property CommandTextHeight() As Integer
        Get
            ' Falls back to 75 when nothing is stored. Val turns non-numeric stored text into 0.
            CommandTextHeight = Val(GetSetting(RegT, "General", "Command Text Height", 75))
        End Get
        Set(ByVal value As Integer)
            SaveSetting(RegT, "General", "Command Text Height", CStr(value))
        End Set
    End Property

    ' delete the oldest files matching the filter in the folder until no more than iMaxFiles remain
    Public Function CleanupFolder(ByVal strFolderPath As String, ByVal strFilter As String, ByVal iMaxFiles As Integer) As Integer
        On Error GoTo L0
        Dim iFileCount As Integer
        Dim strOldestFile As String
        Dim dtOldestFile As Date
        Dim iNumFilesDeleted As Integer

        iNumFilesDeleted = 0
        ' The file list is re-read on every pass, and one file, the one with the earliest
        ' last-write time, is deleted per pass. For example, 12 matching files with iMaxFiles 10
        ' take two passes, and the call returns 2.
        Do While Directory.GetFiles(strFolderPath, strFilter).Count > iMaxFiles
            strOldestFile = ""
            dtOldestFile = Date.MaxValue
            For Each iFile In Directory.GetFiles(strFolderPath, strFilter)
                If File.GetLastWriteTime(iFile) < dtOldestFile Then
                    dtOldestFile = File.GetLastWriteTime(iFile)
                    strOldestFile = iFile
                End If
            Next
            If strOldestFile <> "" Then ' delete this file
                File.Delete(strOldestFile)
                iNumFilesDeleted += 1
            Else
                Exit Do
            End If
        Loop
        ' Returning here keeps a normal exit out of the L0 handler. Any error, such as a missing
        ' folder or a locked file, jumps to L0, logs the error and returns the number of files
        ' deleted up to that point.
        Return iNumFilesDeleted
L0:
        AddToErrorLog("Error in CleanupFolder:  " & Err().Number & " - " & Err().Description)
        Return iNumFilesDeleted
    End Function


End Module
