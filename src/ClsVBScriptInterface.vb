' Gives scripts one object through which they drive the drawing editor and reach a set of general
' helpers. Editor members either press a menu item on frmMain or FrmEdit, or work directly on the
' shared entity array gFile, the layer table DxfLayers and the viewport VP. Most members trap
' errors with On Error, then show the error text or return a neutral value such as "", 0 or False,
' so a failing script call seldom raises. The helper members cover strings, times, number bases,
' files, folders, statistics, timers and registry settings. myFileList links File_GetList to
' File_List, FileList and File_SortList, so File_GetList must run before the others have anything
' to read. Option Compare Text makes plain string comparisons such as = and Select Case ignore
' case throughout the file.
Option Compare Text
Imports System.IO
Imports Microsoft.Win32

Public Class ClsVBScriptInterface
    ''' <summary>
    ''' Holds the full paths returned by the last File_GetList call as a zero-based array; it stays
    ''' Nothing until that call, or until a File_List or FileList read replaces Nothing with a
    ''' one-element array.
    ''' </summary>
    Dim myFileList() As String
    Public Property ScriptName As String

    ''' <summary>
    ''' Shows the handler shape the other members repeat: On Error jumps to the label, and the Exit
    ''' Sub before the label keeps the message box from appearing when nothing fails.
    ''' </summary>
    Public Sub Template()
        On Error GoTo ErrorHandler
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#Region "File Menu Function Wrappers"
    ''' <summary>
    ''' Return True leaves before the ErrorHandler label is reached, so the message box and the
    ''' False result happen only when MnuFileNewProject raises.
    ''' </summary>
    Public Function File_New() As Boolean
        On Error GoTo ErrorHandler
        frmMain.MnuFileNewProject()
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' The extension taken from strFileName decides how LoadProject reads the file; this call and
    ''' File_Insert differ only in the last argument, False here and True there.
    ''' </summary>
    Public Function File_Open(strFileName) As Boolean
        On Error GoTo ErrorHandler
        Dim strExt As String
        strExt = GetFileExtension(strFileName)
        Call frmMain.LoadProject(strFileName, strExt, False)
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    Public Function File_Insert(strFileName) As Boolean
        On Error GoTo ErrorHandler
        Dim strExt As String
        strExt = GetFileExtension(strFileName)
        Call frmMain.LoadProject(strFileName, strExt, True)
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' With no project name, or when WriteProject reports failure, Exit Function returns the
    ''' Boolean default False without any message; only a raised error shows the message box.
    ''' </summary>
    Public Function File_Save() As Boolean
        On Error GoTo ErrorHandler
        If ProjectName = "" Then Exit Function
        If Not frmMain.WriteProject(ProjectName, False) Then Exit Function
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' An existing target file makes this return False at once, so a script cannot overwrite a file
    ''' through it. It and File_SaveSelectedAs differ only in the second WriteProject argument.
    ''' </summary>
    Public Function File_SaveAs(strFileName) As Boolean
        On Error GoTo ErrorHandler
        If File.Exists(strFileName) Then Exit Function
        If Not frmMain.WriteProject(strFileName, False) Then Exit Function
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    Public Function File_SaveSelectedAs(strFileName) As Boolean
        On Error GoTo ErrorHandler
        If File.Exists(strFileName) Then Exit Function
        If Not frmMain.WriteProject(strFileName, True) Then Exit Function
        Return True
ErrorHandler:
        MsgBox(Err.Description)
        Return False
    End Function

    ''' <summary>
    ''' No error trap here, so anything the menu's Click handler raises reaches the calling script.
    ''' </summary>
    Public Sub File_Print()
        frmMain.MnuPrint.PerformClick()
    End Sub
#End Region
#Region "Edit Menu Function Wrappers"
    ''' <summary>
    ''' PerformClick runs the menu item's Click handler as though the user had clicked it, so each
    ''' wrapper in this region behaves exactly like the menu, including any prompts it shows.
    ''' </summary>
    Public Sub Edit_Cut()
        On Error GoTo ErrorHandler
        frmMain.MnuEditCut.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_Copy()
        On Error GoTo ErrorHandler
        frmMain.MnuEditCopy.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_Paste()
        On Error GoTo ErrorHandler
        frmMain.MnuEditPaste.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_Delete()
        On Error GoTo ErrorHandler
        frmMain.MnuEditDelete.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_Group()
        On Error GoTo ErrorHandler
        frmMain.MnuEditGroupSelected.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_Ungroup()
        On Error GoTo ErrorHandler
        frmMain.MnuEditUngroupSelected.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Edit_SelectAll()
        On Error GoTo ErrorHandler
        ' Calls the geometry module directly on gFile rather than going through a menu item.
        modGeometryManagement.SelectAll(gFile)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_SelectChain(ByVal iIndex)
        On Error GoTo ErrorHandler
        ' iIndex goes to ChainSelect unchanged, together with True.
        Call ChainSelect(iIndex, True)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Edit_SelectLayer(ByVal strLayerName)
        On Error GoTo ErrorHandler
        Dim x As Integer

        Dim iLayer As Integer
        ' Layers are searched from index 0 with case ignored. When no name matches, the loop
        ' leaves iLayer one past the end, which is what the next line tests.
        For iLayer = 0 To UBound(DxfLayers)
            If DxfLayers(iLayer).Name.ToUpper = UCase(strLayerName) Then Exit For
        Next

        If iLayer > UBound(DxfLayers) Then Exit Sub

        ' gFile is scanned from index 1, so slot 0 is never examined. Matching entities are added
        ' to the current selection and others keep their state, and the layer's Enable flag is not
        ' checked here.
        For x = 1 To UBound(gFile)
            If gFile(x).Layer = iLayer Then gFile(x).Selected = True
        Next
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_SelectInsideProfile()
        On Error GoTo ErrorHandler
        frmMain.MnuEditSelectInsideProfile.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Selects every entity on an enabled layer that crosses at least one entity that was selected
    ''' when the call began, and then restores the original selection as well. The cost grows with
    ''' the entity count times the number of selected entities.
    ''' </summary>
    Public Sub Edit_SelectIntersecting()
        On Error GoTo ErrorHandler
        Dim iSelected() As Integer
        Dim x As Integer, m As Integer
        Dim icpt1 As dPoint, icpt2 As dPoint
        Dim TO_MS As Integer
        Dim watch As Stopwatch
        TO_MS = 100
        watch = New Stopwatch()
        ' The selected indexes are saved before UnselectAll clears them, because the scan below
        ' needs the original set and the final SelectList call restores it.
        iSelected = GetSelectionIndexes(gFile)
        UnselectAll(gFile)

        watch.Start()
        watch.Restart()
        For x = 1 To UBound(gFile)
            If DxfLayers(gFile(x).Layer).Enable Then
                If Not IsIndexInList(iSelected, x) Then
                    For m = 1 To UBound(iSelected)
                        ' The two intersection points are filled in by the call but only the count
                        ' is used. One hit against any saved entity is enough to select gFile(x).
                        If NumEntityIntersections(gFile(x), gFile(iSelected(m)), icpt1, icpt2) > 0 Then
                            gFile(x).Selected = True
                        End If
                    Next
                End If
            End If
            ' At most every 100 ms the loop calls DoEvents so the window stays responsive during a
            ' long scan; UI events can therefore run while the loop is partway through.
            If watch.ElapsedMilliseconds > TO_MS Then
                System.Windows.Forms.Application.DoEvents()
                watch.Restart()
            End If
        Next
        ' The saved indexes go back to SelectList with False after the scan, so the entities that
        ' were picked at the start are part of the result again.
        Call SelectList(gFile, iSelected, False)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_SelectOpenEnded()
        On Error GoTo ErrorHandler
        frmMain.CMDSelectOpenEnded()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' A numeric string is taken as the color value itself, so "255" gives 255; any other text is
    ''' looked up as a known color name and converted with ColorToLong.
    ''' </summary>
    Public Sub Edit_SelectByColor(ByVal strColorName)
        On Error GoTo ErrorHandler
        Dim iColor As Long
        If IsNumeric(strColorName) Then
            iColor = Val(strColorName)
        Else
            iColor = ColorToLong(Color.FromName(strColorName))
        End If

        Dim x As Integer
        ' Only entities on enabled layers are compared. Matches are added to the selection and
        ' nothing is cleared first.
        For x = 1 To UBound(gFile)
            If DxfLayers(gFile(x).Layer).Enable Then
                If GetColorValue(gFile(x)) = iColor Then
                    gFile(x).Selected = True
                End If
            End If
        Next
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' As the class's Default property, a script can write obj(5) = True or read obj(5). Both
    ''' accessors check IsValidIndex and then the layer's Enable flag before touching gFile.
    ''' </summary>
    Default Public Property Edit_SelectByIndex(ByVal iIndex As Integer) As Boolean
        Get
            On Error GoTo ErrorHandler
            If Not IsValidIndex(iIndex) Then
                MsgBox("The specified index is out of range!")
                Return False
            End If

            ' An entity on a disabled layer is treated like a bad index: a message appears and
            ' False is returned. A False result alone cannot tell the caller whether the entity is
            ' unselected or unreachable.
            If Not DxfLayers(gFile(iIndex).Layer).Enable Then
                MsgBox("The specified entity is not on a visible layer!")
                Return False
            End If

            Return gFile(iIndex).Selected
ErrorHandler:
            MsgBox(Err.Description)
            Return False
        End Get
        Set(ByVal value As Boolean)
            On Error GoTo ErrorHandler
            If Not IsValidIndex(iIndex) Then
                MsgBox("The specified index is out of range!")
                Exit Property
            End If

            ' On a rejected index or a hidden layer the setter leaves the entity's Selected flag
            ' unchanged and shows only the message.
            If Not DxfLayers(gFile(iIndex).Layer).Enable Then
                MsgBox("The specified entity is not on a visible layer!")
                Exit Property
            End If

            gFile(iIndex).Selected = value
            Exit Property
ErrorHandler:
            MsgBox(Err.Description)
        End Set
    End Property
    Public Sub Edit_SelectWindow()
        On Error GoTo ErrorHandler

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Edit_InvertSelection()
        On Error GoTo ErrorHandler
        Dim x As Integer
        ' Each entity on an enabled layer flips its Selected flag; entities on disabled layers
        ' keep theirs, so a hidden selection survives an invert.
        For x = 1 To UBound(gFile)
            If DxfLayers(gFile(x).Layer).Enable Then
                gFile(x).Selected = Not gFile(x).Selected
            End If
        Next
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

#End Region
#Region "Geometry Clean Up Function Wrappers"
    Public Sub Cleanup_HealGaps()
        On Error GoTo ErrorHandler
        frmMain.MnuCleanupHealGaps.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Cleanup_JoinColinear()
        On Error GoTo ErrorHandler
        frmMain.MnuCleanupJoinColinear.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Triggers MnuEditJoinColinearCocircularSegments, which is a different menu item from the one
    ''' Cleanup_JoinColinear presses.
    ''' </summary>
    Public Sub Cleanup_JoinCocircular()
        On Error GoTo ErrorHandler
        frmMain.MnuEditJoinColinearCocircularSegments.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Cleanup_RemoveZeroLength()
        On Error GoTo ErrorHandler
        frmMain.MnuCleanupRemoveZeroLengthEntities.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Cleanup_RemoveDuplicate()
        On Error GoTo ErrorHandler
        frmMain.MnuCleanupRemoveDuplicateEntities.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Cleanup_Chain()
        On Error GoTo ErrorHandler
        frmMain.MnuCleanupChainTheDrawing.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "Draw Menu Function Wrappers"
    ''' <summary>
    ''' Builds a point entity with z fixed at 0, command group 0 and no SetDefaultProperties call.
    ''' The handler is empty, so any error is dropped silently instead of being shown.
    ''' </summary>
    Public Sub Draw_Point(ByVal x, ByVal y)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt1 As dPoint
        pt1 = New dPoint(x, y, 0#)

        Dim lType As entType
        lType = entType.Point
        tmpEnt = New GeometryEntity(lType, pt1, Nothing, Nothing, 0, 0, -1)
        AddEntity(tmpEnt)
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Calls the command routine directly, not a menu item. The empty handler swallows errors
    ''' without a message, and the same holds for the next two wrappers.
    ''' </summary>
    Public Sub Draw_PointAtCenter()
        On Error GoTo ErrorHandler

        Call CMDDrawPointAtCenter()
        Exit Sub
ErrorHandler:
    End Sub

    Public Sub Draw_PointAtEnd()
        On Error GoTo ErrorHandler

        Call CMDDrawPointAtEnd()
        Exit Sub
ErrorHandler:
    End Sub

    Public Sub Draw_PointsOnEntity()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawPointsOnLineOrArc.PerformClick()
        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' A straight segment is an entType.Feed entity from (x1, y1) to (x2, y2) with z fixed at 0.
    ''' SetDefaultProperties runs before AddEntity so the new line gets the default properties.
    ''' </summary>
    Public Sub Draw_Line(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt1 As dPoint
        Dim pt2 As dPoint
        pt1 = New dPoint(x1, y1, 0#)
        pt2 = New dPoint(x2, y2, 0#)

        Dim lType As entType
        lType = entType.Feed
        tmpEnt = New GeometryEntity(lType, pt1, pt2, Nothing, 0, 0, -1)
        tmpEnt.SetDefaultProperties()
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_LinePerpendicular()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawLinePerpendicular.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_LineTangent()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawLineTangent.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_LineBisector()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawBisectorLine.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_LineBestFit()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawLineBestFit.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Adds four Feed edges that share one new command group, tracing x1,y1 to x1,y2 to x2,y2 to
    ''' x2,y1 and back. For corners (0,0) and (2,1) the path is (0,0) (0,1) (2,1) (2,0) (0,0). The
    ''' corners may come in any order, which only changes the direction of travel.
    ''' </summary>
    Public Sub Draw_Rectangle(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity

        ' NewCommandGroup must run before the entities are built, because each one copies the
        ' current CommandGroup value and that shared value is what ties the four edges together.
        NewCommandGroup()
        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(x1, y1, 0#), New dPoint(x1, y2, 0#), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(x1, y2, 0#), New dPoint(x2, y2, 0#), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(x2, y2, 0#), New dPoint(x2, y1, 0#), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(x2, y1, 0#), New dPoint(x1, y1, 0#), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' pt1 to pt2 is the base edge and pt3 sets the height. Taking ptTop as the foot of the
    ''' perpendicular from pt3, for pt1 (0,0), pt2 (4,0) and pt3 (1,3), ptTop is (1,0) and d is 3,
    ''' so the sides rise to (0,3) and (4,3).
    ''' </summary>
    Public Sub Draw_Rectangle3Point(ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal x3, ByVal y3)
        On Error GoTo ErrorHandler
        Dim pt1 As dPoint, pt2 As dPoint, pt3 As dPoint, ptTop As dPoint
        Dim tmpEnt As GeometryEntity, LineEnt As GeometryEntity
        Dim d As Double
        Dim aLine0 As GeometryEntity
        Dim aLine1 As GeometryEntity
        pt1 = New dPoint(x1, y1, 0#)
        pt2 = New dPoint(x2, y2, 0#)
        pt3 = New dPoint(x3, y3, 0#)

        ' Get distance from pt3 to base line
        NewCommandGroup()

        ' The base edge is added first and is also passed to PointPerp, which takes ptTop from it.
        tmpEnt = New GeometryEntity(entType.Feed, pt1, pt2, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        ptTop = PointPerp(tmpEnt, pt3)
        d = pt3.DistanceTo(ptTop)
        ' Both side lines start at a base end and use the direction from ptTop toward pt3 with
        ' length d, so their end points are the two top corners.
        aLine0 = CreateLineAtAngle(pt1, GetAngle(ptTop, pt3), d)
        aLine1 = CreateLineAtAngle(pt2, GetAngle(ptTop, pt3), d)
        ' The remaining three edges continue the outline in order: up from the pt2 end, across the
        ' top, and down to pt1, which closes the loop started by the base edge.
        LineEnt = New GeometryEntity(entType.Feed, aLine1.StartPt, aLine1.EndPt, Nothing, 0, CommandGroup, -1)
        AddEntity(LineEnt)

        LineEnt = New GeometryEntity(entType.Feed, aLine1.EndPt, aLine0.EndPt, Nothing, 0, CommandGroup, -1)
        AddEntity(LineEnt)

        LineEnt = New GeometryEntity(entType.Feed, aLine0.EndPt, pt1, Nothing, 0, CommandGroup, -1)
        AddEntity(LineEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' (x1, y1) is the center and (x2, y2) any corner. Absolute differences give the half-sizes, so
    ''' the corner may lie in any quadrant. Center (5,5) with corner (7,4) gives ptMax (7,6) and
    ''' ptMin (3,4), and the edges run (7,6) (7,4) (3,4) (3,6) (7,6).
    ''' </summary>
    Public Sub Draw_RectangleFromCenter(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim ptMax As dPoint
        Dim ptMin As dPoint
        Dim pt0 As dPoint
        Dim pt1 As dPoint
        pt0 = New dPoint(x1, y1, 0#)
        pt1 = New dPoint(x2, y2, 0#)

        NewCommandGroup()

        ptMax.X = pt0.X + Math.Abs(pt1.X - pt0.X)
        ptMax.Y = pt0.Y + Math.Abs(pt1.Y - pt0.Y)
        ptMin.X = pt0.X - Math.Abs(pt1.X - pt0.X)
        ptMin.Y = pt0.Y - Math.Abs(pt1.Y - pt0.Y)

        tmpEnt = New GeometryEntity(entType.Feed, ptMax, New dPoint(ptMax.X, ptMin.Y, 0#), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)

        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(ptMax.X, ptMin.Y, 0), ptMin, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)

        tmpEnt = New GeometryEntity(entType.Feed, ptMin, New dPoint(ptMin.X, ptMax.Y, 0), Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)

        tmpEnt = New GeometryEntity(entType.Feed, New dPoint(ptMin.X, ptMax.Y, 0), ptMax, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' (x1, y1) to (x2, y2) is the rectangle's center line and w its full width. Offsets of +w/2
    ''' and -w/2 give the two long sides, so a line from (0,0) to (10,0) with w of 4 yields sides 2
    ''' units from it on each side.
    ''' </summary>
    Public Sub Draw_RectangleFromEnd(ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal w)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim oEnt1 As GeometryEntity, oEnt2 As GeometryEntity
        Dim pt0 As dPoint
        Dim pt1 As dPoint
        pt0 = New dPoint(x1, y1, 0#)
        pt1 = New dPoint(x2, y2, 0#)

        NewCommandGroup()

        ' This entity carries command group 0 and is never added. It only serves as the source for
        ' the two offsets.
        tmpEnt = New GeometryEntity(entType.Feed, pt0, pt1, Nothing, 0, 0, -1)
        oEnt1 = OffsetEntity(tmpEnt, w / 2)
        oEnt2 = OffsetEntity(tmpEnt, -w / 2)

        ' The edges run along one offset side, across its far end to the other side, back along
        ' that side, and across the near end, so the outline closes where it began.
        tmpEnt = New GeometryEntity(entType.Feed, oEnt2.StartPt, oEnt2.EndPt, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        tmpEnt = New GeometryEntity(entType.Feed, oEnt2.EndPt, oEnt1.EndPt, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)

        tmpEnt = New GeometryEntity(entType.Feed, oEnt1.EndPt, oEnt1.StartPt, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        tmpEnt = New GeometryEntity(entType.Feed, oEnt1.StartPt, oEnt2.StartPt, Nothing, 0, CommandGroup, -1)
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Draw_RectangleBounding(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        frmMain.MnuDrawBoundingRectangle.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_Polygon()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawPolygon.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Draw_StraightSlot()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawStraightSlot.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_CircularSlot()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawCircularSlot.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimLeader()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawLeaderArrow.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimHorizontal()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionHorizontal.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimVertical()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionVertical.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimParallel()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionParallel.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimRadius()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionRadius.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimDiameter()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionDiameter.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_DimAngle()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawDimensionAngle.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' A full circle is stored as a CWArc whose start and end are the same point, the point at
    ''' angle 0 on the circle. Center (2,3) with r of 1 gives start and end (3,3).
    ''' </summary>
    Public Sub Draw_Circle(ByVal x, ByVal y, ByVal r)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt1 As dPoint, pt2 As dPoint
        pt1 = New dPoint(x, y, 0#)
        pt2 = New dPoint(x + r, y, 0#)
        tmpEnt = New GeometryEntity(entType.CWArc, pt2, pt2, pt1, 0, 0, -1)
        tmpEnt.SetDefaultProperties()
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' The two points are diameter ends: the center is their midpoint and the radius is half their
    ''' distance. (0,0) and (4,0) give center (2,0), radius 2 and start and end (4,0).
    ''' </summary>
    Public Sub Draw_CircleDiameter(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt0 As dPoint
        Dim pt1 As dPoint
        pt0 = GetLineMidPoint(New dPoint(x1, y1, 0#), New dPoint(x2, y2, 0#))
        Dim r As Double
        r = pt0.DistanceTo(New dPoint(x1, y1, 0#))
        pt1 = New dPoint(pt0.X + r, pt0.Y, 0#)
        tmpEnt = New GeometryEntity(entType.CWArc, pt1, pt1, pt0, 0, 0, -1)
        tmpEnt.SetDefaultProperties()
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Draw_Circle3Point(ByVal x1, ByVal y1, ByVal x2, ByVal y2, ByVal x3, ByVal y3)
        On Error GoTo ErrorHandler
        Dim myEnt As GeometryEntity
        Dim pt1 As dPoint, pt2 As dPoint, pt3 As dPoint
        pt1 = New dPoint(x1, y1, 0#)
        pt2 = New dPoint(x2, y2, 0#)
        pt3 = New dPoint(x3, y3, 0#)
        Dim r As Double
        ' When pt2 equals pt3 there are only two distinct points, so pt1 and pt3 are taken as
        ' diameter ends. Otherwise GetArc3Point supplies the circle through all three points.
        If pt2 = pt3 Then
            r = pt1.DistanceTo(pt3) / 2
            myEnt.Center = New dPoint((pt1.X + pt3.X) / 2, (pt1.Y + pt3.Y) / 2, 0#)
            myEnt.StartPt = New dPoint(myEnt.Center.X + r, myEnt.Center.Y, 0#)
            myEnt.EndPt = myEnt.StartPt
            myEnt.Type = entType.CWArc
            myEnt.SetDefaultProperties()
            Call AddEntity(myEnt)
        Else
            myEnt = GetArc3Point(pt1, pt2, pt3)
            r = myEnt.StartRadius()
            ' The arc from GetArc3Point is turned into a full circle by moving start and end to
            ' the angle-0 point and forcing the CWArc type, the same form Draw_Circle produces.
            myEnt.StartPt = New dPoint(myEnt.Center.X + r, myEnt.Center.Y, 0#)
            myEnt.EndPt = myEnt.StartPt
            myEnt.Type = entType.CWArc
            myEnt.SetDefaultProperties()
            Call AddEntity(myEnt)
        End If
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_CircleTangent2()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawCircleTangentToTwoEntities.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_CircleInsideProfile()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawCircleFitInsideProfile.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_EllipseFromCenter()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawEllipseFromCenter.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_EllipseFromCorner()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawEllipseFromCorner.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' The start and end points sit on the circle of radius r about (cx, cy) at angles sa and ea,
    ''' in whatever angle units GetPointAtAngle uses. The arc runs clockwise from the first to the
    ''' second.
    ''' </summary>
    Public Sub Draw_ArcCW(ByVal cx, ByVal cy, ByVal sa, ByVal ea, ByVal r)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt0 As dPoint
        Dim pt1 As dPoint
        Dim pt2 As dPoint
        pt0 = New dPoint(cx, cy, 0#)
        pt1 = New dPoint(GetPointAtAngle(pt0, sa, r))
        pt2 = New dPoint(GetPointAtAngle(pt0, ea, r))

        tmpEnt = New GeometryEntity(entType.CWArc, pt1, pt2, pt0, 0, 0, -1)
        tmpEnt.SetDefaultProperties()
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_ArcCW3Point(ByVal pt1x, ByVal pt1y, ByVal pt2x, ByVal pt2y, ByVal pt3x, ByVal pt3y)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt1 As dPoint
        Dim pt2 As dPoint
        Dim pt3 As dPoint
        pt1 = New dPoint(pt1x, pt1y, 0.0#)
        pt2 = New dPoint(pt2x, pt2y, 0.0#)
        pt3 = New dPoint(pt3x, pt3y, 0.0#)
        tmpEnt = New GeometryEntity(entType.CWArc, ZeroPt, Nothing, Nothing, 0, 0, -1)
        ' GetArc3Point is tried first with pt3 and pt2 swapped. The type is set to CWArc before
        ' the test, so WithinSweep judges the sweep in the clockwise sense.
        tmpEnt = GetArc3Point(pt1, pt3, pt2)
        tmpEnt.Type = entType.CWArc
        ' When pt3's angle from the center falls outside that clockwise sweep, the arc is rebuilt
        ' with the points in their given order, so the arc that is kept passes through pt3.
        If Not tmpEnt.WithinSweep(GetAngle(tmpEnt.Center, pt3)) Then
            tmpEnt = GetArc3Point(pt1, pt2, pt3)
            tmpEnt.Type = entType.CWArc
        End If
        tmpEnt.SetDefaultProperties()
        Call AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Matches Draw_ArcCW except that the entity type is CCWArc, so the same sa and ea produce the
    ''' complementary arc.
    ''' </summary>
    Public Sub Draw_ArcCCW(ByVal cx, ByVal cy, ByVal sa, ByVal ea, ByVal r)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt0 As dPoint
        Dim pt1 As dPoint
        Dim pt2 As dPoint

        pt0 = New dPoint(cx, cy, 0#)
        pt1 = New dPoint(GetPointAtAngle(pt0, sa, r))
        pt2 = New dPoint(GetPointAtAngle(pt0, ea, r))

        tmpEnt = New GeometryEntity(entType.CCWArc, pt1, pt2, pt0, 0, 0, -1)
        tmpEnt.SetDefaultProperties()
        AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_ArcCCW3Point(ByVal pt1x, ByVal pt1y, ByVal pt2x, ByVal pt2y, ByVal pt3x, ByVal pt3y)
        On Error GoTo ErrorHandler
        Dim tmpEnt As GeometryEntity
        Dim pt1 As dPoint
        Dim pt2 As dPoint
        Dim pt3 As dPoint
        pt1 = New dPoint(pt1x, pt1y, 0.0#)
        pt2 = New dPoint(pt2x, pt2y, 0.0#)
        pt3 = New dPoint(pt3x, pt3y, 0.0#)
        tmpEnt = New GeometryEntity(entType.CCWArc, ZeroPt, Nothing, Nothing, 0, 0, -1)
        tmpEnt = GetArc3Point(pt1, pt3, pt2)
        tmpEnt.Type = entType.CCWArc
        ' Same choice as in Draw_ArcCW3Point, but the sweep is tested counterclockwise because the
        ' type was set to CCWArc first.
        If Not tmpEnt.WithinSweep(GetAngle(tmpEnt.Center, pt3)) Then
            tmpEnt = GetArc3Point(pt1, pt2, pt3)
            tmpEnt.Type = entType.CCWArc
        End If
        tmpEnt.SetDefaultProperties()
        Call AddEntity(tmpEnt)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_ArcThroughPoints()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawArcThroughPoints.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Draw_Text()
        On Error GoTo ErrorHandler
        frmMain.MnuDrawText.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub

    Public Sub Draw_RasterFill()
        On Error GoTo ErrorHandler
        ' With nothing selected the call returns quietly. Otherwise the selection is copied into
        ' prof, sized to one slot first, before RasterizeProfile runs with the configured angle
        ' and stepover.
        If GetSelectionCount(gFile) <= 0 Then Exit Sub
        Dim prof() As GeometryEntity
        ReDim prof(0)
        Call CopySelected(gFile, prof)
        RasterizeProfile(prof, CurCFG.RasterAngle, CurCFG.RasterStepover)
        ' The viewport is redrawn so the new raster entities appear without any other action.
        DrawViewport(VP, frmMain.Pic1, Nothing)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_PocketToolpath()
        On Error GoTo ErrorHandler
        ' A True PocketingMethod preference selects CreatePocketToolpath_old; otherwise
        ' CreatePocketToolpath runs. Both paths end with the same redraw.
        If PREFS.PocketingMethod Then
            CreatePocketToolpath_old()
        Else
            CreatePocketToolpath()
        End If
        DrawViewport(VP, frmMain.Pic1, Nothing)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Draw_VCarveToolpath()
        On Error GoTo ErrorHandler
        If GetSelectionCount(gFile) > 0 Then
            ' The selection is copied into the shared prFile1 and every entity of the copy is
            ' selected. Arcs are then broken into pieces one twentieth of the V-carve step, so a
            ' step of 0.1 gives pieces of 0.005, and prFile1 holds that prepared copy when
            ' GenerateVCarvePoints runs.
            CopySelected(gFile, prFile1)
            Call SelectAll(prFile1)
            BreakArcs(prFile1, CurCFG.VCarveStepLength / 20)
            GenerateVCarvePoints()
            DrawViewport(VP, frmMain.Pic1, Nothing)
        End If
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "Tools Menu Function Wrappers"
    ''' <summary>
    ''' iIndex must hold an array of GeometryEntity despite its name. Any other value fails on the
    ''' assignment to tmpChain and shows the message.
    ''' </summary>
    Public Sub Tools_ReverseChain(iIndex)
        On Error GoTo ErrorHandler
        Dim tmpChain() As GeometryEntity
        tmpChain = iIndex
        Call ReverseChainDirection(tmpChain)
        iIndex = tmpChain
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_MoveChainStart()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsMoveChainStart.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_JoinEntities()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsJoinEntities.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_FilletEntities()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsFilletEntities.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_ExtendEntity()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsExtendEntity.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_AdjustRadius()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsAdjustRadius.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_TrimEntity()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsTrimEntity.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_SplitEntity()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsSplitEntity.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_SplitAtMidPoint()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsSplitAtMidpoint.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_BreakArcs()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsBreakArcs.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_MovePoint()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsMovePoint.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_BooleanUnion()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsBooleanUnion.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_BooleanIntersection()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsBooleanIntersection.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_BooleanDifference()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsBooleanDifference.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Tools_UnifyChainDirection()
        On Error GoTo ErrorHandler
        frmMain.MnuToolsUnifyChainDirections.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "Translate Menu Function Wrappers"
    Public Sub Translate_Move()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateMove.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Translate_Copy()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateCopy.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Translate_Offset()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateOffset.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Translate_Mirror()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateMirror.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Translate_Rotate()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateRotate.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub Translate_Scale()
        On Error GoTo ErrorHandler
        frmMain.MnuTranslateScale.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "View Menu Function Wrappers"
    Public Sub View_ZoomExtents()
        On Error GoTo ErrorHandler
        ' Zooms to the extents of the drawing; View_ZoomSelected makes the same call with True in
        ' place of False.
        ZoomWindowExtents(VP, frmMain.Pic1, False)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub View_ZoomWindow(ByVal x1, ByVal y1, ByVal x2, ByVal y2)
        On Error GoTo ErrorHandler
        ' The window corners go to frmMain.ZoomWindow unchanged, so they are in whatever
        ' coordinates that method expects.
        frmMain.ZoomWindow(x1, y1, x2, y2)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub View_ZoomSelected()
        On Error GoTo ErrorHandler
        ZoomWindowExtents(VP, frmMain.Pic1, True)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub View_ZoomIn(ByVal x, ByVal y)
        On Error GoTo ErrorHandler
        ' ZoomIn serves both directions, and only the factor differs: 1.1 here and 0.9 in
        ' View_ZoomOut.
        frmMain.ZoomIn(1.1, x, y)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub View_ZoomOut(ByVal x, ByVal y)
        On Error GoTo ErrorHandler
        frmMain.ZoomIn(0.9, x, y)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub View_Pan(ByVal x1, ByVal y1)
        On Error GoTo ErrorHandler
        ' The pan offset is measured from PanStart, not from the previous pan position, and is
        ' applied to the view as it is now.
        savedVP = VP
        ' The offset is measured from PanStart but applied to the current VP, so calling this
        ' twice with the same point moves the view twice. With PanStart at (0,0), two calls at
        ' (5,0) shift it by 10 in total.
        VP = MoveViewport(VP, x1 - PanStart.X, y1 - PanStart.Y)
        DrawViewport(VP, frmMain.Pic1, Nothing)
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "NC Program Window Function Wrappers"
    Public Sub NC_FileNew()
        On Error GoTo ErrorHandler
        ' Each wrapper in this region presses a menu item on the NC program editor form FrmEdit,
        ' so it acts on that window's program text the way the menu does.
        FrmEdit.MnuFileNew.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FileSave()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFileSave.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FileSaveAs()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFileSaveAs.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditFind()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditFind.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditFindNext()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditFindNext.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditReplace()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditReplace.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditCut()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditCut.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditCopy()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditCopy.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_EditPaste()
        On Error GoTo ErrorHandler
        FrmEdit.MnuEditPaste.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FormatRenumber()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFormatRenumber.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FormatAddSpaces()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFormatAddSpaces.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FormatRemoveSpaces()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFormatRemoveSpaces.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FormatAllCaps()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFormatAllCaps.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_FormatRemoveComments()
        On Error GoTo ErrorHandler
        FrmEdit.MnuFormatRemoveComments.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_GCodeSettings()
        On Error GoTo ErrorHandler
        FrmEdit.MnuGCodeSettings.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_GCodeConvertAll()
        On Error GoTo ErrorHandler
        FrmEdit.MnuGCodeConvertAll.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_GCodeConvertActiveLayer()
        On Error GoTo ErrorHandler
        FrmEdit.MnuGCodeConvertActiveLayer.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub NC_GCodeConvertSelected()
        On Error GoTo ErrorHandler
        FrmEdit.MnuGCodeConvertSelected.PerformClick()
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
#End Region
#Region "Script variables"
    ''' <summary>
    ''' Script variables live in the per-user settings store under a fixed application name and the
    ''' "Script Variables" section. Every value is stored through CStr, so storing 5 reads back as
    ''' "5", and a name that was never stored reads as "".
    ''' </summary>
    Public Property SaveVar(ByVal vName As String) As Object
        Get
            Return GetSetting("SketchNC.v1", "Script Variables", vName, "")
        End Get
        Set(ByVal value As Object)
            '"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings\SketchNC.v1\Script Variables"
            Dim strValue As String = ""
            ' Nothing is saved as an empty string, so it reads back the same as a value that was
            ' never stored.
            If Not IsNothing(value) Then strValue = CStr(value)
            SaveSetting("SketchNC.v1", "Script Variables", vName, strValue)
        End Set
    End Property
#End Region
#Region "Registry Access"
    ''' <summary>
    ''' Uses the same settings store as SaveVar, but the script chooses the application, section and
    ''' value names. Any exception is swallowed: a failed read returns "" and a failed write does
    ''' nothing.
    ''' </summary>
    Public Property RegSetting(ByVal sAppName As String, ByVal sKeyName As String, ByVal sValueName As String) As Object
        Get
            '"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings"
            Try
                Return GetSetting(sAppName, sKeyName, sValueName, "")
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As Object)
            '"HKEY_CURRENT_USER\SOFTWARE\VB and VBA Program Settings"
            Try
                Dim strValue As String = ""
                If Not IsNothing(value) Then strValue = CStr(value)
                SaveSetting(sAppName, sKeyName, sValueName, strValue)
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' sKeyName must be a full key path that begins with a root name such as HKEY_CURRENT_USER, as
    ''' Registry.GetValue and SetValue require.
    ''' </summary>
    Public Property RegValue(ByVal sKeyName As String, ByVal sValueName As String, Optional sValueKind As String = "STRING") As Object
        Get
            '"HKEY_CURRENT_USER\SOFTWARE\SketchNC\Settings"
            '"HKEY_LOCAL_MACHINE\SOFTWARE\SketchNC\Settings"
            Try
                Dim rv = New Object
                Dim dv = New Object
                ' Registry.GetValue returns the default object dv when the key exists but the
                ' value does not, and Nothing when the key itself is missing; an exception gives
                ' "" instead.
                rv = My.Computer.Registry.GetValue(sKeyName, sValueName, dv)
                Return rv
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As Object)
            Try
                '"HKEY_CURRENT_USER\SOFTWARE\SketchNC\Settings"
                Dim kind As Microsoft.Win32.RegistryValueKind
                ' The kind name is matched in any case. Both "EXANDSTRING" and "EXPANDSTRING"
                ' choose ExpandString, and any unknown or omitted name falls back to String.
                Select Case sValueKind.ToUpper()
                    Case "BINARY"
                        kind = RegistryValueKind.Binary
                    Case "DWORD"
                        kind = RegistryValueKind.DWord
                    Case "QWORD"
                        kind = RegistryValueKind.QWord
                    Case "EXANDSTRING", "EXPANDSTRING"
                        kind = RegistryValueKind.ExpandString
                    Case "MULTISTRING"
                        kind = RegistryValueKind.MultiString
                    Case Else
                        kind = RegistryValueKind.String
                End Select
                If IsNothing(value) Then value = ""
                ' The value has to fit the chosen kind, for example a whole number for DWORD. A
                ' mismatch raises and the exception is silently discarded, so the registry is left
                ' unchanged.
                My.Computer.Registry.SetValue(sKeyName, sValueName, value, kind)
            Catch ex As Exception
            End Try
        End Set
    End Property
#End Region
    Public ReadOnly Property ComputerName As String
        Get
            Return My.Computer.Name
        End Get
    End Property
    ''' <summary>
    ''' Returns the bytes free to the current user on the drive that holds AppPath. The property is
    ''' untyped, and ByteFormat can turn the result into text.
    ''' </summary>
    Public ReadOnly Property HDDFreeSpace
        Get
            Return New DriveInfo(Path.GetPathRoot(AppPath)).AvailableFreeSpace
        End Get
    End Property
    Public ReadOnly Property AppVersion As String
        Get
            Return myAppVersion
        End Get
    End Property
    Public ReadOnly Property ApplicationPath As String
        Get
            Return AppPath
        End Get
    End Property
    ''' <summary>
    ''' Tests one bit, numbered 0 to 31 from the least significant. Bit(5, 2) computes 5 And 4,
    ''' which is 4, so it returns True, while Bit(5, 1) gives 5 And 2, which is 0, so False. A bit
    ''' number outside 0 to 31 gives False.
    ''' </summary>
    Public Function Bit(ByVal dValue, ByVal bitNumber) As Boolean
        On Error GoTo ErrorHandler
        Dim bitValue As Double = 0
        If bitNumber < 0 Or bitNumber > 31 Then Return False
        Dim res As Double = 2 ^ bitNumber
        bitValue = dValue And res
ErrorHandler:
        ' Success and failure both fall through to this line, so after an error the result is
        ' whatever bitValue held when the error struck, 0 unless it was already set.
        Return bitValue > 0
    End Function
    ''' <summary>
    ''' GetValueAsString reads the first value from the text starting at position 1. The result is a
    ''' string: "0" gives "False", "2.5" gives "True", and no value at all gives "no data from
    ''' source". InvBool returns the opposite words.
    ''' </summary>
    Public Function Bool(ByVal iValue) As String
        On Error GoTo ErrorHandler
        Dim strValue As String
        Dim d As String
        Dim iPtr As Integer
        strValue = CStr(iValue)
        iPtr = 1
        d = GetValueAsString(strValue, iPtr)
        If d = "" Then
            Return "no data from source"
        End If
        If Val(d) = 0 Then
            Return "False"
        Else
            Return "True"
        End If
ErrorHandler:
        Return ""
    End Function
    Public Function InvBool(ByVal iValue) As String
        On Error GoTo ErrorHandler
        Dim strValue As String
        Dim d As String
        Dim iPtr As Integer
        strValue = CStr(iValue)
        iPtr = 1
        d = GetValueAsString(strValue, iPtr)
        If d = "" Then
            Return "no data from source"
        End If
        If Val(d) = 0 Then
            Return "True"
        Else
            Return "False"
        End If
ErrorHandler:
        Return ""
    End Function
    ''' <summary>
    ''' The value is converted to Double before Format, so non-numeric input raises and returns "".
    ''' For example, 3.14159 with "0.00" gives "3.14".
    ''' </summary>
    Public Function ValueFormat(ByVal dValue As Object, ByVal formatString As String) As String
        On Error GoTo ErrorHandler
        Dim d As Double
        d = dValue
        ValueFormat = Format(d, formatString)
        Exit Function
ErrorHandler:
        Return ""
    End Function
    ''' <summary>
    ''' Thresholds are powers of 1024 with two decimals. 512 gives "512 B" and 1536 gives "1.50 KB".
    ''' Sizes of 1024^4 bytes or more match no branch and return "".
    ''' </summary>
    Public Function ByteFormat(ByVal iSize) As String
        On Error GoTo ErrorHandler
        ByteFormat = ""
        If iSize < 1024 Then
            ByteFormat = ByteFormat & iSize & " B"
        Else
            If iSize < (1024 * 1024) Then
                ByteFormat = ByteFormat & Format(iSize / 1024, "##0.00") & " KB"
            Else
                If iSize < (1024 * 1024 * 1024) Then
                    ByteFormat = ByteFormat & Format(iSize / (1024 * 1024), "##0.00") & " MB"
                Else
                    If iSize < 1024L * 1024 * 1024 * 1024 Then
                        ByteFormat = ByteFormat & Format(iSize / (1024 * 1024 * 1024), "##0.00") & " GB"
                    End If
                End If
            End If
        End If
        Exit Function
ErrorHandler:
        Return ""
    End Function
    Public Function [StrVal](ByVal dValue) As Object
        On Error GoTo ErrorHandler
        ' Val reads only the leading numeric part of the text, so "12abc" gives 12 and "abc" gives
        ' 0.
        Return Val(dValue)
ErrorHandler:
        Return 0
    End Function
    Public Function [ParseVal](ByVal dValue As Object, ByRef iPtr As Integer) As Object
        On Error GoTo ErrorHandler
        Dim strValue As String
        Dim d As Double
        ' iPtr is passed by reference to GetValueAsString, so any change it makes to the position
        ' reaches the calling script.
        strValue = GetValueAsString(dValue, iPtr)
        d = Val(strValue)
        Return d
ErrorHandler:
        Return 0
    End Function
    ''' <summary>
    ''' UseShellExecute opens the file with whatever the shell associates with it, in the file's own
    ''' folder. A missing file does nothing, and On Error Resume Next hides any failure to start.
    ''' </summary>
    Public Sub ShellExecute(ByVal filePath As String, Optional ByVal strArgs As String = "")
        On Error Resume Next
        If File.Exists(filePath) Then
            Dim p As New System.Diagnostics.Process
            With p
                .StartInfo.UseShellExecute = True
                .StartInfo.Arguments = strArgs
                .StartInfo.WorkingDirectory = GetFilePath(filePath)
                .StartInfo.WindowStyle = ProcessWindowStyle.Normal
                .StartInfo.FileName = filePath
                .Start()
            End With
        End If
    End Sub
    Public Function SplitItem(ByVal iString As Object, ByVal sDelimiter As String, ByVal iIndex As Integer) As String
        On Error GoTo ErrorHandler
        Dim strValues() As String
        Dim strWork As String
        Dim strResult As String
        'splits the string at the delimiters and returns the indexed portion
        strWork = CStr(iString)
        strResult = ""
        If IsNothing(strWork) Then strWork = ""
        ' Delimiters match in any case and items are trimmed. For "a, b, c" with "," index 1 gives
        ' "b", a negative index gives the last item "c", and an index past the end gives "".
        strValues = Split(strWork, sDelimiter, , vbTextCompare)
        If iIndex < 0 Then       'Retrieve last item
            strResult = strValues(UBound(strValues)).Trim()
        ElseIf iIndex <= UBound(strValues) Then
            strResult = strValues(iIndex).Trim()
        End If
        SplitItem = strResult
        Exit Function
ErrorHandler:
        Return ""
    End Function
    Public Function SplitItemCount(ByVal iString As Object, ByVal sDelimiter As String) As Integer
        On Error GoTo ErrorHandler
        Dim strSrc As String
        Dim strValues() As String
        Dim iCount As Integer
        strSrc = ""
        If Not IsNothing(iString) Then strSrc = CStr(iString)
        ' The count is the number of delimiters plus one, with empty items included, so "a,b,,c"
        ' with "," counts 4.
        strValues = Split(strSrc, sDelimiter, , vbTextCompare)
        iCount = strValues.Length()
        Return iCount
ErrorHandler:
        Return 0
    End Function
    ''' <summary>
    ''' Pads on the right up to iLength using the first character of padChar, so ("ab", 5, "*")
    ''' gives "ab***". A longer string comes back unchanged and is never cut; PadStringAfter does
    ''' the same thing.
    ''' </summary>
    Public Function PadString(ByVal iString As String, ByVal iLength As Integer, ByVal padChar As String)
        On Error GoTo ErrorHandler
        Dim intPad As Integer
        If IsNothing(iString) Then iString = ""
        intPad = iLength - iString.Length
        PadString = iString
        If intPad > 0 Then PadString = PadString + StrDup(intPad, padChar)
        Exit Function
ErrorHandler:
        Return iString
    End Function
    Public Function PadStringAfter(ByVal iString As String, ByVal iLength As Integer, ByVal padChar As String)
        On Error GoTo ErrorHandler
        Dim intPad As Integer
        If IsNothing(iString) Then iString = ""
        intPad = iLength - iString.Length
        PadStringAfter = iString
        If intPad > 0 Then PadStringAfter = PadStringAfter + StrDup(intPad, padChar)
        Exit Function
ErrorHandler:
        Return iString
    End Function
    Public Function PadStringBefore(ByVal iString As String, ByVal iLength As Integer, ByVal padChar As String)
        On Error GoTo ErrorHandler
        Dim intPad As Integer
        If IsNothing(iString) Then iString = ""
        intPad = iLength - iString.Length
        PadStringBefore = iString
        ' Pads on the left instead, so ("7", 3, "0") gives "007".
        If intPad > 0 Then PadStringBefore = StrDup(intPad, padChar) + PadStringBefore
        Exit Function
ErrorHandler:
        Return iString
    End Function
    Public Function CenterString(ByVal iString As String, ByVal iLength As Integer, ByVal padChar As String)
        On Error GoTo ErrorHandler
        Dim intPad As Long
        intPad = iLength - iString.Length
        CenterString = iString
        ' Padding happens only when at least two characters are missing. The left side gets half
        ' the gap rounded down and the right side the rest, so ("ab", 7, "-") gives "--ab---", and
        ' a one-character gap leaves the string as it was.
        If intPad > 1 Then
            CenterString = StrDup(CInt(intPad \ 2), padChar) & iString
            If CenterString.Length < iLength Then CenterString = CenterString & StrDup(iLength - CenterString.Length, padChar)
        End If
        Exit Function
ErrorHandler:
        Return iString
    End Function
#Region "Date and Time Functions"
    Public Function [SecondsToTime](ByVal lSeconds) As Object
        On Error GoTo ErrorHandler
        Dim hrs As Long
        Dim mins As Long
        Dim secs As Long
        'this routine takes a value of seconds in long format and converts 
        'it into a time string with hours, minutes, and seconds 
        hrs = lSeconds \ 3600
        ' mins holds whole minutes and secs holds leftover seconds from here on, so the output
        ' reads h:mm:ss. For example, 3725 gives hrs 1, then mins 2 and secs 5, which is
        ' "1:02:05". Hours are not zero-padded and do not wrap at 24.
        secs = lSeconds - (hrs * 3600)
        mins = secs \ 60
        secs = secs - (mins * 60)
        SecondsToTime = hrs & ":" & Format(mins, "00") & ":" & Format(secs, "00")
        Exit Function
ErrorHandler:
        Return ""
    End Function

    Public Function TimeToSeconds(ByVal lTime) As Object
        On Error GoTo ErrorHandler
        Dim strSplitTime() As String
        Dim s As String
        Dim seconds As Double
        s = CStr(lTime)
        strSplitTime = Split(s, ":")
        Select Case UBound(strSplitTime)
            Case 2
                'hrs : mins : secs
                seconds = Val(strSplitTime(0)) * 3600 + Val(strSplitTime(1)) * 60 + Val(strSplitTime(2))
            Case 1
                'mins : secs
                seconds = Val(strSplitTime(0)) * 60 + Val(strSplitTime(1))
            Case Else
                'secs
                seconds = Val(strSplitTime(0))
        End Select
        TimeToSeconds = seconds
        Exit Function
ErrorHandler:
        Return 0
    End Function
    Public Function [TimeOfDay]() As Object
        On Error GoTo ErrorHandler
        ' Gives seconds since midnight, for example 14:30:15 as 52215, which is the form
        ' FormatTime takes.
        Return DatePart(DateInterval.Hour, Now) * 3600 +
            DatePart(DateInterval.Minute, Now) * 60 +
            DatePart(DateInterval.Second, Now)
ErrorHandler:
        Return 0
    End Function
    Public Function [CurrentDate]() As Object
        On Error GoTo ErrorHandler
        Dim strDate As String
        ' Assigning the date to a String uses the current culture's short date format, so the text
        ' varies with system settings.
        strDate = Today
        Return strDate
ErrorHandler:
        Return 0
    End Function
    Public Function [CurrentTime]() As Object
        On Error GoTo ErrorHandler
        Dim strDate As String
        Dim strTime As String
        Dim i As Integer
        strDate = Now
        ' Now is turned into culture-formatted text and everything after its first space is
        ' returned. Any AM/PM marker therefore stays attached to the time.
        i = InStr(strDate, " ")
        strTime = Mid(strDate, i + 1)
        Return strTime
ErrorHandler:
        Return 0
    End Function
    ''' <summary>
    ''' In 12-hour mode the first hour gets 12 hours added so it reads as 12, and times from 13:00
    ''' on lose 12 hours. 45 gives "12:00:45 AM", 43200 gives "12:00:00 PM" and 52215 gives "2:30:15
    ''' PM".
    ''' </summary>
    Public Function [FormatTime](ByVal iTime As Object, Optional ByVal b24Hour As Boolean = False) As Object
        On Error GoTo ErrorHandler
        Dim strTime As String
        If b24Hour Then
            strTime = SecondsToTime(iTime)
        ElseIf iTime < 3600 Then
            strTime = SecondsToTime(iTime + 12 * 60 * 60) & " AM"
        ElseIf iTime < 12 * 60 * 60 Then
            strTime = SecondsToTime(iTime) & " AM"
        ElseIf iTime < 13 * 60 * 60 Then
            strTime = SecondsToTime(iTime) & " PM"
        Else
            strTime = SecondsToTime(iTime - 12 * 60 * 60) & " PM"
        End If
        Return strTime
ErrorHandler:
        Return ""
    End Function
    Public Function DayOfWeek() As String
        On Error GoTo ErrorHandler
        Dim strDay As String
        ' Returns today's weekday name in the system language.
        strDay = WeekdayName(Weekday(Today))
        Return strDay
ErrorHandler:
        Return ""
    End Function
#End Region
#Region "Numerical Base Conversions"
    Public Function DecimalToHex(ByVal iValue As Double, ByVal RLen As Integer) As String
        On Error GoTo ErrorHandler
        ' The Double overload passes the value straight on, while the Object overload below first
        ' converts with CLng, which rounds to a whole number. On an error both return RLen zeros.
        DecimalToHex = Base10To16(iValue, RLen)
        Exit Function
ErrorHandler:
        Return StrDup(RLen, "0")
    End Function
    Public Function DecimalToHex(ByVal iValue As Object, ByVal RLen As Integer) As String
        On Error GoTo ErrorHandler
        Dim lValue As Long
        lValue = CLng(iValue)
        DecimalToHex = Base10To16(lValue, RLen)
        Exit Function
ErrorHandler:
        Return StrDup(RLen, "0")
    End Function
    Public Function Base10To16(ByVal iValue As Object, ByVal Rlen As Integer) As String
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim iDigit As Integer
        Base10To16 = ""
        ' The output always has exactly Rlen digits, most significant first. A value too large for
        ' that many digits returns "0" alone.
        If iValue >= 16 ^ Rlen Then Return "0"
        For i = Rlen - 1 To 0 Step -1
            ' Each pass takes the digit for 16^i and subtracts it from the value. For 255 with
            ' Rlen 4 the digits are 0, 0, 15 and 15, which gives "00FF".
            iDigit = Fix(iValue / (16 ^ i))
            Base10To16 = Base10To16 & Mid("0123456789ABCDEF", iDigit + 1, 1)
            iValue = iValue - (iDigit * (16 ^ i))
        Next
        Exit Function
ErrorHandler:
        Return ""
    End Function
    Public Function HexToDecimal(ByVal iString As Object) As Object
        On Error GoTo ErrorHandler
        HexToDecimal = Base16To10(iString)
        Exit Function
ErrorHandler:
        Return 0
    End Function
    Public Function Base16To10(ByVal iString As Object) As Object
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim iDigit As Integer
        Dim iValue As Double
        Dim iLen As Integer
        iValue = 0
        iLen = iString.Length
        For i = 0 To iLen - 1
            ' Digits are read from the right with rising powers of 16, in any case, so "1A" gives
            ' 10 + 1 * 16 = 26. iString must expose Length and Substring, as a String does.
            iDigit = InStr(1, "0123456789ABCDEF", iString.Substring(iLen - i - 1, 1), vbTextCompare) - 1
            iValue = iValue + (iDigit * (16 ^ i))
        Next
        Return iValue
ErrorHandler:
        Return 0
    End Function
    Public Function DecimalToOctal(ByVal iValue As Object, ByVal iLength As Integer)
        'Convert base 10 to base 8
        On Error GoTo ErrorHandler
        DecimalToOctal = Base10To8(iValue, iLength)
        Exit Function
ErrorHandler:
        Return 0
    End Function
    Public Function Base10To8(ByVal iValue As Object, ByVal iLength As Integer)
        On Error GoTo ErrorHandler
        Dim i As Integer
        Dim iDigit As Integer
        Base10To8 = ""
        ' Works like Base10To16 with base 8, so (8, 3) gives "010", and a value of 8^iLength or
        ' more returns "0".
        If iValue >= 8 ^ iLength Then Return "0"
        For i = iLength - 1 To 0 Step -1
            iDigit = Fix(iValue / (8 ^ i))
            Base10To8 = Base10To8 & Mid("01234567", iDigit + 1, 1)
            iValue = iValue - (iDigit * (8 ^ i))
        Next
        Exit Function
ErrorHandler:
        Return ""
    End Function
    Public Function OctalToDecimal(ByVal iVal) As Object
        On Error GoTo ErrorHandler
        OctalToDecimal = Base8To10(iVal)
        Exit Function
ErrorHandler:
        Return 0
    End Function
    Public Function Base8To10(ByVal iVal) As Object
        On Error GoTo ErrorHandler
        Dim strVal As String
        Dim sDigit As String
        Dim value As Long
        Dim i As Integer
        strVal = CStr(iVal)
        value = 0
        For i = 0 To strVal.Length() - 1
            sDigit = strVal.Substring(i, 1)
            ' Each character is read with Val and weighted by its power of 8 from the right, so
            ' "17" gives 1 * 8 + 7 = 15. A non-digit counts as 0.
            value = value + Val(sDigit) * (8 ^ (strVal.Length - 1 - i))
        Next i
        Return value
ErrorHandler:
        Return 0
    End Function
#End Region
    'snap value to incremental interval multiple
    Public Function SnapVal(ByVal iVal As Object, ByVal dInterval As Double)
        On Error GoTo ErrorHandler
        Dim dValue As Double
        dValue = iVal
        ' The value rounds to the nearest multiple of dInterval, with an exact half rounding
        ' toward zero, the same way on both sides of zero. With interval 5: 7 gives 5, 8 becomes
        ' 13 and truncates to 10, -8 gives -10, and 7.5 gives 5.
        If (Math.Abs(dValue) / dInterval - Fix(Math.Abs(dValue) / dInterval)) > 0.5 Then
            If dValue >= 0 Then
                dValue = dValue + dInterval
            Else
                dValue = dValue - dInterval
            End If
        End If
        SnapVal = Fix(dValue / dInterval) * dInterval
        Exit Function
ErrorHandler:
        Return iVal
    End Function
#Region "File Handling"
    Public Function File_Exists(ByVal filepath As String) As Boolean
        On Error GoTo ErrorHandler
        Return File.Exists(filepath)
ErrorHandler:
        Return False
    End Function
    ''' <summary>
    ''' Each File_ member in this region has a twin without the underscore that forwards to it, so
    ''' scripts may use either spelling.
    ''' </summary>
    Public Function FileExists(ByVal filepath As String) As Boolean
        Return File_Exists(filepath)
    End Function

    ''' <summary>
    ''' Returns the length in bytes, or 0 when the file is missing or cannot be read.
    ''' </summary>
    Public Function File_Size(ByVal filepath As String)
        On Error GoTo ErrorHandler
        If File.Exists(filepath) Then
            Return FileLen(filepath)
        End If
ErrorHandler:
        Return 0
    End Function
    Public Function FileSize(ByVal filepath As String)
        Return File_Size(filepath)
    End Function

    Public Function File_Read(ByVal filepath As String) As String
        On Error GoTo ErrorHandler
        ' Any failure returns "", so a missing file and an empty one look the same to the script.
        Return File.ReadAllText(filepath)
ErrorHandler:
        Return ""
    End Function
    Public Function FileRead(ByVal filepath As String) As String
        Return File_Read(filepath)
    End Function
    Public Function File_Write(ByVal filepath As String, ByVal filedata As String) As Boolean
        On Error GoTo ErrorHandler
        ' WriteAllText creates the file or replaces its whole content; File_Append adds to the end
        ' instead.
        File.WriteAllText(filepath, filedata)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileWrite(ByVal filepath As String, ByVal filedata As String) As Boolean
        Return File_Write(filepath, filedata)
    End Function
    Public Function File_Append(ByVal filepath As String, ByVal filedata As String) As Boolean
        On Error GoTo ErrorHandler
        File.AppendAllText(filepath, filedata)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileAppend(ByVal filepath As String, ByVal filedata As String) As Boolean
        Return File_Append(filepath, filedata)
    End Function
    Public Function File_AppendLine(ByVal filepath As String, ByVal filedata As String) As Boolean
        On Error GoTo ErrorHandler
        File.AppendAllText(filepath, filedata & vbCrLf)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileAppendLine(ByVal filepath As String, ByVal filedata As String) As Boolean
        Return File_AppendLine(filepath, filedata)
    End Function
    Public Function File_AddToLog(ByVal filepath As String, ByVal iString As String) As Boolean
        On Error GoTo ErrorHandler
        ' Each line of iString becomes its own log line, prefixed with the current time in culture
        ' format and " -- ".
        Dim strLines() As String = Split(iString, vbCrLf)
        For Each sLine As String In strLines
            If File.Exists(filepath) Then
                ' Before each line, a log over 10240000 bytes is copied to a name from
                ' GetUniqueFileName and deleted, so the append that follows starts a fresh file.
                If FileLen(filepath) > 10240000 Then
                    File.Copy(filepath, GetUniqueFileName(filepath))
                    File.Delete(filepath)
                End If
            End If
            File.AppendAllText(filepath, Now & " -- " & sLine & vbCrLf)
        Next
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileAddToLog(ByVal filepath As String, ByVal iString As String) As Boolean
        Return File_AddToLog(filepath, iString)
    End Function

    Public Function File_GetList(ByVal strFolderPath As String, ByVal strFilter As String)
        On Error GoTo ErrorHandler
        ' Only the folder itself is searched, using the filter's wildcards. The result is the
        ' highest index, so three files give 2, and no match or an error gives -1. On an error the
        ' previous list stays in place.
        myFileList = Directory.GetFiles(strFolderPath, strFilter)
        Return myFileList.Count - 1
ErrorHandler:
        Return -1
    End Function
    Public Function FileGetList(ByVal strFolderPath As String, ByVal strFilter As String)
        Return File_GetList(strFolderPath, strFilter)
    End Function

    Property File_List(ByVal iIndex As Integer) As String
        Get
            On Error GoTo ErrorHandler
            If IsNothing(myFileList) Then ReDim myFileList(0)
            ' An index past the end returns "", and a negative index raises and also returns "".
            ' The setter changes only the list in memory, never a file, and ignores indexes past
            ' the end.
            If iIndex <= UBound(myFileList) Then
                Return myFileList(iIndex)
            End If
ErrorHandler:
            Return ""
        End Get
        Set(ByVal value As String)
            On Error GoTo ErrorHandler
            If IsNothing(value) Then value = ""
            If iIndex <= UBound(myFileList) Then
                myFileList(iIndex) = value
            End If
            Exit Property
ErrorHandler:
        End Set
    End Property

    ''' <summary>
    ''' Twin of File_List, with the same behavior on the same list.
    ''' </summary>
    Property FileList(ByVal iIndex As Integer) As String
        Get
            On Error GoTo ErrorHandler
            If IsNothing(myFileList) Then ReDim myFileList(0)
            If iIndex <= UBound(myFileList) Then
                Return myFileList(iIndex)
            End If
ErrorHandler:
            Return ""
        End Get
        Set(ByVal value As String)
            On Error GoTo ErrorHandler
            If IsNothing(value) Then value = ""
            If iIndex <= UBound(myFileList) Then
                myFileList(iIndex) = value
            End If
            Exit Property
ErrorHandler:
        End Set
    End Property

    Public Sub File_SortList()
        On Error GoTo ErrorHandler
        ' The list starts at index 0, which SortStringArray leaves out, so it is sorted whole.
        Array.Sort(myFileList, StringComparer.OrdinalIgnoreCase)
        Exit Sub
ErrorHandler:
    End Sub
    Public Sub FileSortList()
        File_SortList()
    End Sub

    Public Function File_Copy(ByVal strSource As String, ByVal strDest As String) As Boolean
        On Error GoTo ErrorHandler
        If Not File.Exists(strSource) Then Return False
        ' An existing destination is deleted first, so the copy always replaces it. A missing
        ' source returns False before anything is touched.
        If File.Exists(strDest) Then File.Delete(strDest)
        File.Copy(strSource, strDest)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileCopy(ByVal strSource As String, ByVal strDest As String) As Boolean
        Return File_Copy(strSource, strDest)
    End Function


    Public Function File_Move(ByVal strSource As String, ByVal strDest As String) As Boolean
        On Error GoTo ErrorHandler
        If Not File.Exists(strSource) Then Return False
        ' Like File_Copy, any existing destination is deleted before Rename moves the source into
        ' its place.
        If File.Exists(strDest) Then File.Delete(strDest)
        Rename(strSource, strDest)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileMove(ByVal strSource As String, ByVal strDest As String) As Boolean
        Return File_Move(strSource, strDest)
    End Function

    Public Function File_Rename(ByVal strSource As String, ByVal strDest As String) As Boolean
        On Error GoTo ErrorHandler
        If Not File.Exists(strSource) Then Return False
        ' Unlike File_Move, an existing destination makes this return False and leaves both files
        ' alone.
        If File.Exists(strDest) Then Return False
        Rename(strSource, strDest)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileRename(ByVal strSource As String, ByVal strDest As String) As Boolean
        Return File_Rename(strSource, strDest)
    End Function

    Public Function File_Delete(ByVal strFilePath As String) As Boolean
        On Error GoTo ErrorHandler
        ' A file that is already absent still counts as success and returns True.
        If File.Exists(strFilePath) Then File.Delete(strFilePath)
        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FileDelete(ByVal strFilePath As String) As Boolean
        Return File_Delete(strFilePath)
    End Function

    Public Function File_GetPath(ByVal strPath As String) As String
        On Error GoTo ErrorHandler
        Dim l As Integer
        l = Math.Max(InStrRev(strPath, "\"), InStrRev(strPath, "/"))
        ' Everything before the last \ or / is returned. For example, "C:\a\b.txt" gives
        ' "C:\a". A path with no separator, or one only at the start, gives "".
        If l > 1 Then
            Return Left(strPath, l - 1)
        End If
ErrorHandler:
        Return ""
    End Function
    Public Function FileGetPath(ByVal strPath As String) As String
        Return File_GetPath(strPath)
    End Function

    Public Function File_GetName(ByVal strPath As String) As String
        On Error GoTo ErrorHandler
        Dim l As Integer
        l = Math.Max(InStrRev(strPath, "\"), InStrRev(strPath, "/"))
        ' The text after the last \ or / is returned. A path without any separator, or one
        ' ending in one, gives "".
        If l > 0 Then
            If l < Len(strPath) Then
                Return Mid(strPath, l + 1)
            End If
        End If
ErrorHandler:
        Return ""
    End Function
    Public Function FileGetName(ByVal strPath As String) As String
        Return File_GetName(strPath)
    End Function

    Public Function File_GetExt(ByVal strPath As String) As String
        On Error GoTo ErrorHandler
        Dim l As Integer
        ' The last dot anywhere in the path is used, including one inside a folder name, so
        ' "x.tar.gz" gives "gz". A trailing dot or no dot gives "".
        l = InStrRev(strPath, ".")
        If l > 0 Then
            If l < Len(strPath) Then
                Return Mid(strPath, l + 1)
            End If
        End If
ErrorHandler:
        Return ""
    End Function
    Public Function FileGetExt(ByVal strPath As String) As String
        Return File_GetExt(strPath)
    End Function

    Public Function File_RemoveExt(ByVal strPath As String) As String
        On Error GoTo ErrorHandler
        Dim l As Integer
        l = InStrRev(strPath, ".")
        ' Everything before the last dot is returned, so "C:\a\b.txt" gives "C:\a\b". A path
        ' without a dot, or with one only at the start, gives "" rather than the path.
        If l > 1 Then
            Return Left(strPath, l - 1)
        End If
ErrorHandler:
        Return ""
    End Function
    Public Function FileRemoveExt(ByVal strPath As String) As String
        Return File_RemoveExt(strPath)
    End Function

    Public Function File_NameFromDate() As String
        On Error GoTo ErrorHandler
        Dim res As String
        Dim d As Date
        d = Now
        Dim lYear As Long
        lYear = DatePart(DateInterval.Year, d)
        Dim lMonth As Long
        lMonth = DatePart(DateInterval.Month, d)
        Dim lDay As Long
        lDay = DatePart(DateInterval.Day, d)
        Dim lHour As Long
        lHour = DatePart(DateInterval.Hour, d)
        Dim lMinute As Long
        lMinute = DatePart(DateInterval.Minute, d)
        ' Builds month-day-year_hourminute with zero padding and a 24-hour clock. The resolution
        ' is one minute, so two calls within the same minute give the same name.
        res = Format(lMonth, "00") & "-"
        res = res & Format(lDay, "00") & "-"
        res = res & Format(lYear, "0000") & "_"
        res = res & Format(lHour, "00")
        res = res & Format(lMinute, "00")
        Return res
ErrorHandler:
        Return False
    End Function
    Public Function FileNameFromDate() As String
        Return File_NameFromDate()
    End Function
#End Region
#Region "Folder Functions"
    Public Function Folder_Exists(ByVal strFolderPath As String) As Boolean
        'Return True if Folder exists
        On Error GoTo ErrorHandler
        Return Directory.Exists(strFolderPath)
ErrorHandler:
        Return False
    End Function
    Public Function FolderExists(ByVal strFolderPath As String) As Boolean
        Return Folder_Exists(strFolderPath)
    End Function

    Public Function Folder_Create(ByVal strFolderPath As String) As Boolean
        'Create the folder and ancestors
        On Error GoTo ErrorHandler

        ' MakeFolder creates the folder along with any missing parent folders, and success is
        ' reported unless it raises.
        MakeFolder(strFolderPath)

        Return True
ErrorHandler:
        Return False
    End Function
    Public Function FolderCreate(ByVal strFolderPath As String) As Boolean
        Return Folder_Create(strFolderPath)
    End Function

    Public Function Folder_Cleanup(ByVal strFolderPath As String, ByVal strFilter As String, ByVal iMaxFiles As Long)
        On Error GoTo ErrorHandler
        ' Returns whatever CleanupFolder returns, or 0 when it raises.
        Return CleanupFolder(strFolderPath, strFilter, iMaxFiles)
ErrorHandler:
        Return 0
    End Function
    Public Function FolderCleanup(ByVal strFolderPath As String, ByVal strFilter As String, ByVal iMaxFiles As Long)
        Return Folder_Cleanup(strFolderPath, strFilter, iMaxFiles)
    End Function
#End Region
#Region "Statistics Functions"
    Public Function StatsAverage(ByVal iString As String) As Double
        ' Each statistic first parses the text with ConvertStringListToDouble. A Nothing result,
        ' or one whose upper bound is 0, returns 0 without calling the statistic; StatsMode
        ' returns Nothing in those cases.
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_Average(dList)
    End Function
    Public Function StatsStdDev(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_StandardDeviation(dList)
    End Function
    Public Function StatsRMS(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_RMS(dList)
    End Function
    Public Function StatsMedian(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_Median(dList)
    End Function
    Public Function StatsMode(ByVal iString As String) As Double()
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return Nothing
        If UBound(dList) = 0 Then Return Nothing
        ' Mode returns an array because several values can tie for the most frequent.
        Return Stats_Mode(dList)
    End Function

    Public Function StatsMin(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_Min(dList)
    End Function
    Public Function StatsMax(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_Max(dList)
    End Function
    Public Function StatsRange(ByVal iString As String) As Double
        Dim dList() As Double = ConvertStringListToDouble(iString)
        If IsNothing(dList) Then Return 0
        If UBound(dList) = 0 Then Return 0
        Return Stats_Range(dList)
    End Function
#End Region
#Region "Timer Functions"
    Public Sub TimerStart(ByVal index)
        ' Timer state lives in the MyTimer routines, and index selects which timer each of these
        ' calls starts, stops, pauses, resumes or reads.
        MyTimerStart(index)
    End Sub
    Public Sub TimerStop(ByVal index)
        MyTimerStop(index)
    End Sub
    Public Sub TimerPause(ByVal index)
        MyTimerPause(index)
    End Sub
    Public Sub TimerResume(ByVal index)
        MyTimerResume(index)
    End Sub
    Public Function TimerIsRunning(ByVal index) As Boolean
        Return MyTimerIsRunning(index)
    End Function
    Public Function TimerIsPaused(ByVal index) As Boolean
        Return MyTimerIsPaused(index)
    End Function
    Public Function TimerValue(ByVal index) As Object
        Return MyTimerValue(index)
    End Function
#End Region
End Class
