Option Compare Text
Option Strict Off
Option Explicit On

Module modDisplays

    ' This file contains routines that can be used to save and retrieve form
    ' positions int multi-display setups.  Also has a routine to get the toolbar
    ' layout.

    Public Structure DisplayInfoStruct
        Dim NumDisplays As Integer
        Dim PrimaryDisplay As Integer
        ''' <summary>
        ''' Entries 1 to NumDisplays hold the working areas. Slot 0 is never filled and the loops
        ''' never read it.
        ''' </summary>
        Dim sysDisplays() As Drawing.Rectangle

        ''' <summary>
        ''' Call GetCurrentDisplay first, or sysDisplays is still empty. For a primary area at 0,0
        ''' that is 1920 by 1040, this gives 960,520.
        ''' </summary>
        Public Function ScreenMiddle() As Drawing.Point
            ' returns the middle of the primary screen
            With sysDisplays(PrimaryDisplay)
                ScreenMiddle.X = .X + .Width / 2
                ScreenMiddle.Y = .Y + .Height / 2
            End With
        End Function

    End Structure

    Private CurrentDisplay As DisplayInfoStruct

    Public Structure RectStruct
        Dim X As Integer
        Dim Y As Integer
        Dim Width As Integer
        Dim Height As Integer

        ''' <summary>
        ''' If the part count is not 4, all fields stay 0, so IsValid fails. A part that is not a
        ''' number throws on the implicit conversion.
        ''' </summary>
        Public Sub New(iString As String)
            ' converts a string to a rectangle structure.
            ' the string is in format "x,y,width,height"
            Dim Sarr() As String
            Dim i As Integer

            Sarr = Split(iString, ",")

            i = Sarr.Length
            If i <> 4 Then Exit Sub

            X = Sarr(0)
            Y = Sarr(1)
            Width = Sarr(2)
            Height = Sarr(3)

        End Sub

        Public Sub New(iFrm As Form)
            ' Converts a form into a rectangle structure
            X = iFrm.Left
            Y = iFrm.Top
            Width = iFrm.Width
            Height = iFrm.Height

        End Sub

        Public Overrides Function ToString() As String
            ToString = X & ","
            ToString &= Y & ","
            ToString &= Width & ","
            ToString &= Height
        End Function

        ''' <summary>
        ''' Only a zero sum is rejected, so the "0,0,0,0" default and a bad string both count as
        ''' invalid.
        ''' </summary>
        Public Function IsValid() As Boolean
            ' Checks if a rectangle structure can represent a window.
            If Width + Height = 0 Then Return False
            Return True
        End Function

    End Structure

    ''' <summary>
    ''' Also deletes old per-form keys: _left, _top, _width and _height values, and _display values
    ''' that contain ":".
    ''' </summary>
    Public Sub GetCurrentDisplay()
        ' Returns the current display setup
        Dim aDisplay As Screen
        Dim NumDisplays As Integer
        Dim KeyValues As String(,)
        Dim ValueName As String
        Dim i As Integer

        ' get all active screens
        NumDisplays = Screen.AllScreens.Count

        CurrentDisplay.NumDisplays = NumDisplays
        ' ReDim to NumDisplays gives indexes 0 to NumDisplays, so the first screen goes in slot 1.
        ReDim CurrentDisplay.sysDisplays(NumDisplays)

        ' store the current display working areas and find primary display
        NumDisplays = 0
        For Each aDisplay In Screen.AllScreens
            NumDisplays += 1
            CurrentDisplay.sysDisplays(NumDisplays) = aDisplay.WorkingArea
            If aDisplay.Primary Then CurrentDisplay.PrimaryDisplay = NumDisplays
        Next aDisplay

        ' delete saved locations from registry!
        KeyValues = GetAllSettings("SketchNC.v1", "Display")
        ' GetAllSettings returns Nothing when the section has no values yet.
        If IsNothing(KeyValues) Then Exit Sub

        For i = 0 To UBound(KeyValues, 1)
            ValueName = KeyValues(i, 0)
            ' Toolbars save _left and _top too. Names starting with tb or ts are skipped so their
            ' layout survives this cleanup.
            If Left(ValueName, 2) = "tb" Or Left(ValueName, 2) = "ts" Then Continue For

            If InStr(ValueName, "_left") Then
                DeleteSetting("SketchNC.v1", "Display", ValueName)
            End If

            If InStr(ValueName, "_top") Then
                DeleteSetting("SketchNC.v1", "Display", ValueName)
            End If

            If InStr(ValueName, "_width") Then
                DeleteSetting("SketchNC.v1", "Display", ValueName)
            End If

            If InStr(ValueName, "_height") Then
                DeleteSetting("SketchNC.v1", "Display", ValueName)
            End If

            ' Only _display values written in the comma format are kept.
            If InStr(ValueName, "_display") Then
                If InStr(KeyValues(i, 1), ":") Then
                    DeleteSetting("SketchNC.v1", "Display", ValueName)
                End If
            End If
        Next i

    End Sub

    Public Sub SaveFormPosition(ByRef myForm As Form)
        ' Saves form position, size and possibly state
        ' and screen location
        Dim myRectangle As RectStruct
        Dim myName As String

        ' Any error ends the save without a message.
        On Error GoTo SaveExit

        myRectangle = New RectStruct(myForm)

        GetCurrentDisplay()

        ' save form information
        myName = myForm.Name.ToLower
        If myName = "" Then Exit Sub

        SaveSetting("SketchNC.v1", "Display", myName & "_state", myForm.WindowState.ToString)

        ' Bounds are saved only in Normal state. A maximized or minimized form keeps its last
        ' normal bounds while its state is still updated.
        If myForm.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            SaveSetting("SketchNC.v1", "Display", myName & "_display", myRectangle.ToString)
        End If

SaveExit:
    End Sub

    Public Sub RestoreFormPosition(ByRef myForm As Form)
        ' Restores form position and size
        Dim myRectangle As RectStruct
        Dim myName As String
        Dim wState As String
        Dim i As Integer

        ' A bad stored string throws in RectStruct, and that also ends up centring the form.
        On Error GoTo FormCenter

        ' restores form information
        myName = myForm.Name.ToLower
        ' This must run before any jump to FormCenter, because centring reads CurrentDisplay.
        GetCurrentDisplay()
        If myName = "" Then Exit Sub

        wState = GetSetting("SketchNC.v1", "Display", myName & "_state", FormWindowState.Normal.ToString)
        myRectangle = New RectStruct(GetSetting("SketchNC.v1", "Display", myName & "_display", "0,0,0,0"))

        If Not myRectangle.IsValid Then GoTo FormCenter

        Dim TestPoint As Point

        ' find out if form is going to be displayed on screen
        For i = 1 To CurrentDisplay.NumDisplays
            TestPoint.X = myRectangle.X
            TestPoint.Y = myRectangle.Y
            If CurrentDisplay.sysDisplays(i).Contains(TestPoint) Then Exit For

            TestPoint.X = myRectangle.X + myRectangle.Width
            TestPoint.Y = myRectangle.Y
            If CurrentDisplay.sysDisplays(i).Contains(TestPoint) Then Exit For
        Next i

        ' if window is not diplayed on any of the system screens, center it on the primary screen
        If i > CurrentDisplay.NumDisplays Then GoTo FormCenter

        ' Bounds are set before WindowState, so a restored maximized form returns to these normal
        ' bounds.
        myForm.Left = myRectangle.X
        myForm.Top = myRectangle.Y

        myForm.Width = myRectangle.Width
        myForm.Height = myRectangle.Height

        Select Case wState
            Case System.Windows.Forms.FormWindowState.Maximized.ToString
                myForm.WindowState = System.Windows.Forms.FormWindowState.Maximized
            Case System.Windows.Forms.FormWindowState.Minimized.ToString
                myForm.WindowState = System.Windows.Forms.FormWindowState.Minimized
            Case Else
                myForm.WindowState = System.Windows.Forms.FormWindowState.Normal
        End Select
        Exit Sub

FormCenter:
        FormCenterOnScreen(myForm)
    End Sub

    Public Sub FormCenterOnScreen(ByRef myForm As Form)
        ' Centers a form on the primary screen
        Dim p As System.Drawing.Point

        ' Example: middle X 960, form width 800, X = 960 - 400 = 560.
        p.X = System.Math.Round(CurrentDisplay.ScreenMiddle.X - myForm.Width / 2)
        p.Y = System.Math.Round(CurrentDisplay.ScreenMiddle.Y - myForm.Height / 2)
        myForm.Location = p
        myForm.Size = New System.Drawing.Size(myForm.Width + 1, myForm.Height)

    End Sub

    Public Sub FormCenterOnForm(ParentForm As Form, ByRef myForm As Form)
        ' Positions a form centered with a parent form
        ' the forms can be on different screens depending
        ' on the setup. This may even resize the form
        ' if necessary.
        Dim r As RectStruct

        r = New RectStruct(ParentForm)

        ' Example: parent Left 100, Width 1000, child Width 400, X = 100 + 500 - 200 = 400. No
        ' screen limits are applied.
        r.X = r.X + r.Width / 2 - myForm.Width / 2
        r.Y = r.Y + r.Height / 2 - myForm.Height / 2
        With myForm
            .Left = r.X
            .Top = r.Y
            .Width += 1
        End With

    End Sub

    Public Function FormOverlaps(ParentForm As Form, myForm As Form) As Boolean
        ' Returns if two forms are overlapping - even if not on the
        ' same screen

        Dim P1X As Integer
        Dim P2X As Integer
        Dim P1Y As Integer
        Dim P2Y As Integer
        Dim m1X As Integer
        Dim m2X As Integer
        Dim m1Y As Integer
        Dim m2Y As Integer

        P1X = ParentForm.Left
        P2X = ParentForm.Left + ParentForm.Width
        P1Y = ParentForm.Top
        P2Y = ParentForm.Top + ParentForm.Height

        m1X = myForm.Left
        m2X = myForm.Left + myForm.Width
        m1Y = myForm.Top
        m2Y = myForm.Top + myForm.Height

        ' Touching edges count as no overlap. This block covers a form
        ' that crosses the parent's top or bottom edge. Only a horizontal gap rules it out.
        If m1Y < P1Y And m2Y > P1Y Or
           m1Y < P2Y And m2Y > P2Y Or
           m1Y < P1Y And m2Y > P2Y Then
            If m2X < P1X Then Exit Function
            If m1X > P2X Then Exit Function

            Return True
        End If

        ' The top lies inside the parent's height, including a top equal to the parent's
        ' top.
        If m1Y >= P1Y And m1Y < P2Y Then
            If m1X >= P1X And m1X < P2X Then Return True
            If m1X < P1X And m2X > P1X Then Return True
            If m1X < P2X And m2X > P2X Then Return True
        End If

        Return False

    End Function

    Public Structure TBLayoutStruct
        ' Information about a toolbar layout
        Dim Name As String
        Dim Dock As DockStyle
        Dim Top As Integer
        Dim Left As Integer
    End Structure

    ''' <summary>
    ''' Slot 0 is unused. Start with ReDim ToolbarLayout(0) so Length is 1 and the first toolbar
    ''' lands at index 1.
    ''' </summary>
    Public ToolbarLayout() As TBLayoutStruct
    ' this array stores the toolbar layout of the toolstrips in 
    ' the app. Initialise it before use!

    Public Sub LoadToolbarLayout(ByRef myToolStrip As ToolStrip)
        ' Stores a toolbar's layout information
        ' The layout is loaded into ToolbarLayout with that key
        ' tbName_layout
        Dim myName As String
        Dim i As Integer

        ' Each call appends, so loading the same strip twice adds a duplicate entry.
        i = ToolbarLayout.Length

        myName = myToolStrip.Name.ToLower

        ReDim Preserve ToolbarLayout(i)
        With ToolbarLayout(i)
            .Name = myName
            ' With no saved value, the strip's current Dock, Top and Left are kept.
            .Dock = CInt(GetSetting("SketchNC.v1", "Display", myName & "_dock", CInt(myToolStrip.Dock)))
            .Top = CInt(GetSetting("SketchNC.v1", "Display", myName & "_top", myToolStrip.Top))
            .Left = CInt(GetSetting("SketchNC.v1", "Display", myName & "_left", myToolStrip.Left))
        End With


    End Sub

    ''' <summary>
    ''' Keys use the lowercased name. Only names starting with tb or ts escape the cleanup in
    ''' GetCurrentDisplay.
    ''' </summary>
    Public Sub SaveToolbarLayout(ByRef myToolStrip As ToolStrip)
        ' Saves a toolbar's layout information
        ' The layout is saved with key
        ' tbName_layout
        Dim myName As String

        myName = myToolStrip.Name.ToLower

        SaveSetting("SketchNC.v1", "Display", myName & "_dock", CInt(myToolStrip.Dock))
        SaveSetting("SketchNC.v1", "Display", myName & "_left", myToolStrip.Left)
        SaveSetting("SketchNC.v1", "Display", myName & "_top", myToolStrip.Top)
    End Sub

    ''' <summary>
    ''' Sorts by Dock value, then Top, then Left, and applies the strips in that order.
    ''' </summary>
    Public Sub RestoreToolbarLayout()
        ' Sets the layout according to the layout stored
        Dim sorted As Boolean
        Dim i As Integer
        Dim x As TBLayoutStruct

        ' sort structure
        Do
            sorted = True
            ' Starts at 1 to skip the empty slot 0. With zero or one toolbar nothing runs.
            For i = 1 To UBound(ToolbarLayout) - 1
                If ToolbarLayout(i).Dock > ToolbarLayout(i + 1).Dock Then
                    x = ToolbarLayout(i + 1)
                    ToolbarLayout(i + 1) = ToolbarLayout(i)
                    ToolbarLayout(i) = x
                    sorted = False
                End If
            Next i
        Loop While sorted = False

        ' Swaps only neighbours with the same Dock, so the order from the first pass is kept.
        Do
            sorted = True
            For i = 1 To UBound(ToolbarLayout) - 1
                If ToolbarLayout(i).Dock = ToolbarLayout(i + 1).Dock Then
                    If ToolbarLayout(i).Top > ToolbarLayout(i + 1).Top Then
                        x = ToolbarLayout(i + 1)
                        ToolbarLayout(i + 1) = ToolbarLayout(i)
                        ToolbarLayout(i) = x
                        sorted = False
                    End If
                End If
            Next i
        Loop While sorted = False

        Do
            sorted = True
            For i = 1 To UBound(ToolbarLayout) - 1
                If ToolbarLayout(i).Dock = ToolbarLayout(i + 1).Dock And ToolbarLayout(i).Top = ToolbarLayout(i + 1).Top Then
                    If ToolbarLayout(i).Left > ToolbarLayout(i + 1).Left Then
                        x = ToolbarLayout(i + 1)
                        ToolbarLayout(i + 1) = ToolbarLayout(i)
                        ToolbarLayout(i) = x
                        sorted = False
                    End If
                End If
            Next i
        Loop While sorted = False


        ' now display the toolstips
        frmMain.tbContainer.TopToolStripPanel.Controls.Clear()
        For i = 1 To UBound(ToolbarLayout)
            ' An unknown name gives Nothing here and the assignment throws, because this routine
            ' has no error handler.
            GetTBRef(ToolbarLayout(i).Name).Dock = ToolbarLayout(i).Dock
            GetTBRef(ToolbarLayout(i).Name).Left = ToolbarLayout(i).Left
            GetTBRef(ToolbarLayout(i).Name).Top = ToolbarLayout(i).Top
            frmMain.tbContainer.TopToolStripPanel.Controls.Add(GetTBRef(ToolbarLayout(i).Name))
            ' Handles pending messages between strips, so each placement is processed before the
            ' next.
            Application.DoEvents()
        Next i

    End Sub

    Public Function GetTBRef(iString As String) As System.Windows.Forms.ToolStrip
        ' Saved names are lowercase, so the match goes through ToUpper.
        Select Case iString.ToUpper
            Case "TBFILE"
                Return frmMain.tbFile
            Case "TBEDIT"
                Return frmMain.tbEdit
            Case "TBVIEW"
                Return frmMain.tbView
            Case "TBTRANSLATE"
                Return frmMain.tbTranslate
            Case "TSDRAWDIMENSION"
                Return frmMain.tsDrawDimension
            Case "TSDRAWMISC"
                Return frmMain.tsDrawMisc
            Case "TSDRAWPOINTS"
                Return frmMain.tsDrawPoints
            Case "TSDRAWLINES"
                Return frmMain.tsDrawLines
            Case "TSDRAWRECTANGLE"
                Return frmMain.tsDrawRectangle
            Case "TSDRAWCIRCLE"
                Return frmMain.tsDrawCircle
            Case "TSDRAWARC"
                Return frmMain.tsDrawArc
            Case "TBTOOLS"
                Return frmMain.tbTools
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Gives the distinct Top values in first-seen order, starting at index 1. Example: tops 0, 0,
    ''' 25 give {0, 0, 25}, where slot 0 is only a placeholder.
    ''' </summary>
    Public Function GetRowTops() As Integer()
        ' Returns an array of the distinct rows of tooltips
        Dim i As Integer

        Dim RetVal(0) As Integer

        Dim rowcount As Integer
        Dim arrCount As Integer

        rowcount = 0
        For i = 1 To UBound(ToolbarLayout)
            arrCount = UBound(RetVal)
            For rowcount = 1 To arrCount
                If RetVal(rowcount) = ToolbarLayout(i).Top Then Exit For
            Next rowcount
            ' The inner loop found no match, so rowcount is past the end and the top is appended.
            If rowcount > UBound(RetVal) Then
                arrCount = arrCount + 1
                ReDim Preserve RetVal(arrCount)
                RetVal(arrCount) = ToolbarLayout(i).Top
            End If
        Next i

        Return RetVal

    End Function

End Module
