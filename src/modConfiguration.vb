' Holds the program's preference and configuration state and moves it between built-in defaults
' and the per-user registry store behind GetSetting and SaveSetting. PREFS carries viewport,
' drawing, color and cleanup preferences. CurCFG carries viewport toggles, renumbering, editor,
' font and per-command options, and SPNConfig holds navigation device axis mappings; the G-code
' output record PosT and the default layer defLayer are filled here too. GetDefaultSettings resets
' the records, LoadProgramSettings then overwrites only the values that have a stored key, and
' SaveProgramSettings writes them back under the same section and key names. Option Compare Text
' makes string comparisons here, including the Select Case on stored raster codes, ignore case.
Option Compare Text
Module modConfiguration
    ''' <summary>
    ''' The single module-wide preference record: GetDefaultSettings and GetDefaultColorSettings
    ''' fill it, LoadProgramSettings overwrites fields whose keys are stored, and
    ''' SaveProgramSettings writes it back, so readers see whichever of these ran last.
    ''' </summary>
    Public PREFS As PREFS_TYPE
    ''' <summary>
    ''' Fields are grouped as the persistence code groups them: viewport and drawing values go under
    ''' Preferences_Viewport and Preferences_Drawing, cl* colors under Preferences_Colors, and the
    ''' b* flags and tolerances under Preferences_Cleanup. A new field needs a default, a load line
    ''' and a save line, or it starts at its type's zero value on every run.
    ''' </summary>
    Structure PREFS_TYPE
        Public GridX As Double
        Public GridY As Double
        Public OrthoAngle As Double 'orhto angle last used in degrees
        Public EnableViewSmoothing As Boolean
        Public MouseWheelDir As Boolean
        ''' <summary>
        ''' Integer read with CInt(Val(...)), so a stored "5.6" rounds to 6; the default is 5.
        ''' </summary>
        Public MouseWheelScale As Integer
        Public PointMarkerSize As Integer
        ''' <summary>
        ''' PointMarkerSize (default 3) and PickDistance (default 8) are whole numbers read with Val
        ''' then CInt, so "8px" still yields 8 and text with no leading number yields 0.
        ''' </summary>
        Public PickDistance As Integer
        ''' <summary>
        ''' Default 10; stored and read back as a plain integer string under Preferences_Drawing.
        ''' </summary>
        Public AutoSaveInterval As Integer
        Public DefaultColorType As Integer ' 0 - random, 1 - by layer
        ''' <summary>
        ''' Persisted as "&amp;H" followed by the 8-digit Base10To16 text and read back through
        ''' Base16To10; the default set in GetDefaultSettings is zero.
        ''' </summary>
        Public clDefaultColor As Long ' color
        ''' <summary>
        ''' ArcResolution and ArcFitTolerance are forced to non-negative whole numbers on load by
        ''' Math.Abs(Fix(...)), even when no key is stored, and saving writes the Fix value, so
        ''' fractions never persist.
        ''' </summary>
        Public ArcResolution As Double
        Public ArcFitTolerance As Double
        ''' <summary>
        ''' Stored under the key "Old pocketing method" in Preferences_Drawing; default False.
        ''' </summary>
        Public PocketingMethod As Boolean
        Public CreateAsGroup As Boolean
        Public SketchMinLength As Double
        'cleanup
        Public DimensionPrecisionLinear As Double
        ''' <summary>
        ''' Both dimension precisions are saved through RegionalFormat with an empty format argument
        ''' and read back with Val, which reads only a leading number with a period as decimal
        ''' separator.
        ''' </summary>
        Public DimensionPrecisionAngle As Double
        'render colors
        Public clBackColor As Long
        ''' <summary>
        ''' Every cl* render color in this group is reset by GetDefaultColorSettings and persisted
        ''' as "&amp;H" plus 8 hex digits; LoadProgramSettings leaves a color unchanged when its key
        ''' is absent.
        ''' </summary>
        Public clZeroColor As Long
        Public clLineColor As Long
        Public clArcCWColor As Long
        Public clArcCCWColor As Long
        Public clPointColor As Long
        Public clGrid As Long
        Public clCrossHair As Long
        Public clObjectSnap As Long
        Public clSelected As Long
        Public clStartPoints As Long
        Public clEndPoints As Long
        Public clPreview As Long
        Public clThemeColor1 As Long
        Public clThemeColor2 As Long
        Public clThemeColor3 As Long
        Public clThemeTextColor As Long
        'cleanup
        Public bHealGaps As Boolean
        ''' <summary>
        ''' The b* cleanup flags are saved as CStr(CInt(flag)), which gives "-1" for True and "0"
        ''' for False. They are read back with CBool(Val(...)), so any nonzero stored number counts
        ''' as True.
        ''' </summary>
        Public bRemoveZeroLength As Boolean
        Public bRemoveDuplicate As Boolean
        Public bRemoveColinear As Boolean
        Public bReChainGeometry As Boolean
        ''' <summary>
        ''' Default 0.005; saved with RegionalFormat and read with Val.
        ''' </summary>
        Public MaxGapDistance As Double
        ''' <summary>
        ''' Loading truncates this value and takes its absolute value, as for ArcResolution, so the
        ''' default 10 stays 10 and a stored 7.9 becomes 7.
        ''' </summary>
        Public ColinearTolerance As Double
        Public AbsoluteArcCenter As Boolean
        Public FanucATAN As Boolean
    End Structure
    ''' <summary>
    ''' The single module-wide configuration record. Its arrays exist only after allocation:
    ''' ScriptColors after GetDefaultScriptColorSettings, and FontFolders after GetDefaultSettings
    ''' or a stored font list.
    ''' </summary>
    Public CurCFG As CFG_TYPE
    ''' <summary>
    ''' Options are grouped by persistence section: Viewport, Renumber, Editor Settings, Fonts and
    ''' Commands. ScriptEditorStyle, ScriptColors and EnableScriptColoring only receive defaults,
    ''' and none of them, nor EditorStyle, is read or written by the load and save routines here.
    ''' </summary>
    Structure CFG_TYPE
        Public GridON As Boolean
        Public SnapOn As Boolean
        Public OSnapOn As Boolean
        ''' <summary>
        ''' Persisted by member name through ToString and restored with System.Enum.Parse, so
        ''' renaming a WindowSnapEnum member makes an already stored name fail to parse.
        ''' </summary>
        Public WindowSnap As WindowSnapEnum
        Public ShowWhichPoints As Integer 'points flag 0=all 1=start only
        Public ViewArcCenters As Boolean 'draw centers of selected arcs
        Public ViewStartPointsWhenSelected As Boolean
        Public ViewAllPointsWhenSelected As Boolean
        'renumber exported code
        Public Renumber_All As Boolean
        Public Renumber_Remove As Boolean
        Public Renumber_GotoOnly As Boolean
        Public Renumber_AllButBlank As Boolean
        Public Renumber_Existing As Boolean
        ''' <summary>
        ''' Renumbering defaults to starting at 1, stepping by 1, with up to 4 digits. All
        ''' Renumber_* values live in the Renumber section, with booleans stored as "-1" or "0".
        ''' </summary>
        Public Renumber_StartBlockNumber As Integer
        Public Renumber_IncBlockNumber As Integer
        Public Renumber_BlockMaxDigits As Integer
        Public Renumber_AddSpaces As Boolean
        'editor
        Public EditorStyle As DisplayStyleStruct
        ''' <summary>
        ''' Editor font and colorizing defaults come from GetDefaultSettings and persist under
        ''' Editor Settings; the font color is stored as hex text like the cl* colors.
        ''' </summary>
        Public Editor_FontName As String
        Public Editor_FontSize As Integer
        Public Editor_FontBold As Boolean
        Public Editor_FontItalic As Boolean
        Public Editor_FontColor As Long
        Public Editor_ColorizeEnable As Boolean
        Public Editor_ColorizeSizeLimit As Integer
        'script editor
        Public EnableScriptColoring As Boolean
        ''' <summary>
        ''' Indexed by ElementType. GetDefaultScriptColorSettings ReDims it and fills indexes 0 to
        ''' 7, so the array is unallocated until that routine runs.
        ''' </summary>
        Public ScriptColors() As Long
        Public ScriptEditorStyle As DisplayStyleStruct
        'commands persistent options
        Public CopyGeometry As Boolean
        Public MarkCenter As Boolean
        Public MoveCenter As Boolean
        Public DogBoneRadius As Double
        Public OffsetDistance As Double
        Public PocketToolDiameter As Double
        Public PocketStepover As Double
        Public PocketFinishAmount As Double
        ''' <summary>
        ''' Integer code with default 0, stored as plain text; nothing in this module limits its
        ''' range.
        ''' </summary>
        Public PocketDirection As Integer
        Public ProfileBoolean As Integer
        ''' <summary>
        ''' Defaults are 6 sides, PolygonFromRadius False and PolygonSidesLength 0.0; the sides
        ''' length is saved with CStr rather than RegionalFormat.
        ''' </summary>
        Public NumPolygonSides As Integer
        Public PolygonFromRadius As Boolean
        Public PolygonSidesLength As Double
        Public LeadArrowWidth As Double
        Public LeadArrowLength As Double
        Public dimScale As Double
        Public StraightSlotWidth As Double
        Public StraightSlotEndRadius As Double
        ''' <summary>
        ''' Slot end types and reference points are saved with CStr of the enum, which writes the
        ''' underlying number ("0" or "1"), and are loaded with CType(Val(...)). They therefore
        ''' round-trip as numbers, unlike RasterDirection or VCarveToolType, which are stored by
        ''' name.
        ''' </summary>
        Public StraightSlotEndType As SlotEndType
        Public StraightSlotEndRefPoint As SlotEndRefPoint
        Public CircularSlotBaseRadius As Double
        Public CircularSlotWidth As Double
        Public CircularSlotEndRadius As Double
        Public CircularSlotEndType As SlotEndType
        Public CircularSlotEndRefPoint As SlotEndRefPoint
        ''' <summary>
        ''' Defaults are False, 1.0 and 2; the number is held as a Double and saved with plain CStr.
        ''' </summary>
        Public PointsOnEntityByLength As Boolean
        Public PointsOnEntityLength As Double
        Public PointsOnEntityNumber As Double
        ''' <summary>
        ''' The default from GetDefaultSettings sizes this to two slots and sets only index 1, to
        ''' the Fonts folder under AppPath. Loading replaces the whole array with the stored list,
        ''' split on the literal two-character text "^M".
        ''' </summary>
        Public FontFolders() As String
        Public DrawTextFontName As String
        Public DrawTextHeight As Double
        ''' <summary>
        ''' Integer code with default 0, stored as plain text.
        ''' </summary>
        Public DrawTextMirror As Integer
        Public DrawTextSpacing As Double
        Public RasterStepover As Double
        Public RasterAngle As Double
        ''' <summary>
        ''' Saved by member name. Loading also accepts the numeric codes 0, 1 and 2, mapped to
        ''' BIDIRECTIONAL, LEFT_TO_RIGHT and RIGHT_TO_LEFT.
        ''' </summary>
        Public RasterDirection As RasterDirectionType
        Public BoundingRectangleAngle As Double
        Public RectangleWidth As Double
        ''' <summary>
        ''' Saved by member name; loading also accepts the numbers 0 and 1 as VBIT and BALLNOSE.
        ''' </summary>
        Public VCarveToolType As VCarveToolEnum
        Public VCarveToolAngle As Double
        Public VCarveToolDiameter As Double
        Public VCarveStepLength As Double
        ''' <summary>
        ''' Holds VCarveWhichSideEnum values (2 or 3) in a plain Integer, so the default 2 is
        ''' OUTSIDE.
        ''' </summary>
        Public VCarveWhichSide As Integer
        Public FitArcMaxRadius As Double
        ''' <summary>
        ''' Default CW; persisted by member name, "None", "CW" or "CCW", and parsed back with
        ''' Enum.Parse.
        ''' </summary>
        Public UnifyDir As ChainDirEnum
    End Structure

    ''' <summary>
    ''' Font and color set for a text view. Colors are Long values like the cl* preferences, and
    ''' FontSize is a Single, unlike the Integer Editor_FontSize.
    ''' </summary>
    Public Structure DisplayStyleStruct
        Public BackColor As Long
        Public FontColor As Long
        Public FontName As String
        Public FontSize As Single
        Public FontBold As Boolean
        Public FontItalic As Boolean
    End Structure

    ''' <summary>
    ''' SlotEndRefPoint and SlotEndType persist as their numeric values through CStr and
    ''' CType(Val(...)), so renumbering their members changes the meaning of stored settings.
    ''' </summary>
    Public Enum SlotEndRefPoint
        SLOT_END_END = 0
        SLOT_END_RAD_CENTER = 1
    End Enum

    Public Enum SlotEndType
        RADIUS = 0
        SQUARE = 1
    End Enum

    Public Enum VCarveToolEnum
        VBIT = 0
        BALLNOSE = 1
    End Enum

    ''' <summary>
    ''' Printer settings record; none of the default, load or save routines in this module touches
    ''' it.
    ''' </summary>
    Public AppPrintSettings As AppPrinterSettingsType
    Public Structure AppPrinterSettingsType
        Public PrinterName As String
        Public Orientation As Integer
        Public Color As Boolean
        Public numCopies As Integer
        Public PageSize As dPoint
    End Structure
    ''' <summary>
    ''' Implicit values are None 0, CW 1 and CCW 2. UnifyDir is stored by name, so renaming members
    ''' breaks stored values while renumbering does not.
    ''' </summary>
    Public Enum ChainDirEnum
        None = 0
        CW
        CCW
    End Enum

    ''' <summary>CurCFG.VCarveWhichSide: the chain direction codes of GetChainDirection.</summary>
    Public Enum VCarveWhichSideEnum
        OUTSIDE = 2
        INSIDE = 3
    End Enum

    ''' <summary>CurCFG.ProfileBoolean: 0 is split.</summary>
    Public Enum gBoolean
        BOOLEAN_UNION = 1
        BOOLEAN_INTERSECTION = 2
        BOOLEAN_DIFFERENCE = 3
    End Enum

    ''' <summary>Indexes of CurCFG.ScriptColors.</summary>
    Public Enum ElementType
        [NOTHING] = 0
        FUNCTION_KEYWORD
        FUNCTION_NAME
        STRING_LITERAL
        NUMBERS
        COMMENT
        VARIABLES
        BRACKETS
    End Enum
#Region "Connexion Space Navigator"
    ''' <summary>
    ''' One entry per navigation control in SPNConfig: an axis code from the list below, a speed,
    ''' and a reverse flag.
    ''' </summary>
    Public Structure SpaceNavigatorType
        Dim Axis As Integer
        Dim Speed As Integer
        Dim Reversed As Boolean
        '0 - Pan up/down
        '1 - Pan left/right
        '2 - Pan in/out
        '3 - Spin Axis X
        '4 - Spin Axis Y
        '5 - Spin Axis Z
    End Structure
    ''' <summary>
    ''' Six slots, 0 to 5. The default, load and save routines here use only slots 1 to 5, keyed as
    ''' Pan LR, Pan UD, Spin, Tilt and Zoom.
    ''' </summary>
    Public SPNConfig(5) As SpaceNavigatorType
    Public SpaceNavigatorEnabled As Boolean
#End Region

#Region "Defaults & persistent settings"
    ''' <summary>
    ''' Resets every preference, configuration, G-code output and default layer field to its
    ''' built-in value. Color and script color defaults are set first by their own routines, so
    ''' those routines can also be called alone to reset only colors. AppPath must be set
    ''' before this runs, because the default font folder is built from it.
    ''' </summary>
    Sub GetDefaultSettings()

        ' The with-blocks below touch no field that these two routines set, so swapping their
        ' order with the blocks would not change the result.
        GetDefaultColorSettings()
        GetDefaultScriptColorSettings()

        'preferences
        With PREFS
            ' Grid spacing defaults to 0.1 on both axes, and OrthoAngle to 30.
            .GridX = 0.1
            .GridY = 0.1
            .OrthoAngle = 30
            .EnableViewSmoothing = False
            .MouseWheelDir = False
            .MouseWheelScale = 5
            .PointMarkerSize = 3
            .PickDistance = 8
            .AutoSaveInterval = 10
            .DefaultColorType = 1
            .clDefaultColor = CLng(&H0&)
            ' ArcResolution 25 and ArcFitTolerance 10 are already whole and positive, so the
            ' Abs(Fix()) normalization on load leaves these defaults unchanged.
            .ArcResolution = 25
            .ArcFitTolerance = 10
            .PocketingMethod = False
            .CreateAsGroup = True
            .SketchMinLength = 0.001
            'cleanup
            .DimensionPrecisionLinear = 0.0001
            .DimensionPrecisionAngle = 0.001
            ' All five cleanup passes default on, with MaxGapDistance 0.005 and ColinearTolerance
            ' 10.
            .bHealGaps = True
            .bRemoveZeroLength = True
            .bRemoveDuplicate = True
            .bRemoveColinear = True
            .bReChainGeometry = True
            .MaxGapDistance = 0.005
            .ColinearTolerance = 10
            .AbsoluteArcCenter = False
            .FanucATAN = False
        End With
        'configs
        With CurCFG
            ' Grid, snap and object snap start on, and WindowSnap starts as WindowSnapEnum.Right.
            .GridON = True
            .SnapOn = True
            .OSnapOn = True
            .WindowSnap = WindowSnapEnum.Right
            .ShowWhichPoints = 0
            .ViewArcCenters = False
            .ViewStartPointsWhenSelected = False
            .ViewAllPointsWhenSelected = False
            'renumber commands
            .Renumber_All = True
            .Renumber_Remove = False
            .Renumber_GotoOnly = False
            .Renumber_AllButBlank = False
            .Renumber_Existing = False
            .Renumber_StartBlockNumber = 1
            .Renumber_IncBlockNumber = 1
            .Renumber_BlockMaxDigits = 4
            .Renumber_AddSpaces = True
            'text editor
            .Editor_FontName = "Courier New"
            .Editor_FontSize = 11
            .Editor_FontBold = False
            .Editor_FontItalic = False
            .Editor_FontColor = CLng(&HFF0000)
            .Editor_ColorizeSizeLimit = 256
            .Editor_ColorizeEnable = True
            'copy geometry
            .CopyGeometry = False
            'mark center
            .MarkCenter = False
            .MoveCenter = True
            .DogBoneRadius = 1
            'offset
            .OffsetDistance = 1
            'pocket
            .PocketToolDiameter = 1
            .PocketStepover = 0.5
            .PocketFinishAmount = 0.005
            .PocketDirection = 0
            'profile / join
            .ProfileBoolean = 0
            'perimeter polygon
            .NumPolygonSides = 6
            .PolygonFromRadius = False
            .PolygonSidesLength = 0.0
            'lead
            .LeadArrowLength = 0.5
            .LeadArrowWidth = 0.25
            'dimensions
            .dimScale = 1.0
            'create slot
            .StraightSlotWidth = 1.0
            .StraightSlotEndType = SlotEndType.RADIUS
            .StraightSlotEndRadius = 0.5
            .StraightSlotEndRefPoint = SlotEndRefPoint.SLOT_END_RAD_CENTER
            'Points on Entity
            .PointsOnEntityByLength = False
            .PointsOnEntityLength = 1.0
            .PointsOnEntityNumber = 2
            'fonts
            ReDim .FontFolders(1)
            ' The program's own Fonts folder, where default.chr ships.
            .FontFolders(1) = AppPath & "\Fonts"
            'draw text
            .DrawTextFontName = "Default"
            .DrawTextHeight = 1.0
            .DrawTextMirror = 0
            .DrawTextSpacing = 1.0
            'rasterize
            .RasterStepover = 0.02
            .RasterAngle = 0.0
            .RasterDirection = RasterDirectionType.BIDIRECTIONAL
            'boundingrectangle
            .BoundingRectangleAngle = 0.0
            .RectangleWidth = 1.0
            'vcarve
            .VCarveToolType = VCarveToolEnum.VBIT
            .VCarveToolAngle = 60
            .VCarveToolDiameter = 0.5
            .VCarveStepLength = 0.01
            ' The V-carve defaults are VBIT, angle 60, diameter 0.5 and step 0.01; side 2 is
            ' VCarveWhichSideEnum.OUTSIDE.
            .VCarveWhichSide = 2
            'fit arc
            .FitArcMaxRadius = 1.0
            'Unify chain direction
            .UnifyDir = ChainDirEnum.CW

            'Scripting
            'script editing
            .ScriptEditorStyle.FontName = "Consolas"
            ' ScriptEditorStyle is set only here. Its colors go through ColorToLong so they share
            ' the Long form of the other color fields.
            .ScriptEditorStyle.FontSize = 11.0
            .ScriptEditorStyle.FontBold = False
            .ScriptEditorStyle.FontItalic = False
            .ScriptEditorStyle.FontColor = ColorToLong(Color.SteelBlue)
            .ScriptEditorStyle.BackColor = ColorToLong(Color.White)
        End With
        'gcode defaults
        With PosT
            ' Only the listed PosT fields get defaults; LoadProgramSettings later overwrites them
            ' from the G-Code Settings section when keys exist.
            .Decimals = 4
            .ThreeAxisOutput = True
            .IncrementalOutput = False
            .CenterAbsolute = False
            .CenterAsR = False
            .CutStartCode = ""
            .CutEndCode = ""
            .GHeader = ""
            .GFooter = ""
            .ToolChangeCode = ""
            'numbering
            .NumStyle = 1
            .NumComments = True
            .NumMaxDigits = 4
            .NumFirstBlock = 1
            .NumBlockInc = 1
            .AddSpaces = True
        End With
        'defLayer
        With defLayer
            ' defLayer is never read from or written to the settings store. After each load it is
            ' assigned to DXFLayers(0).GSettings, so these values become layer 0's settings.
            .EnableZStep = False
            .ZLevelOutput = False
            .ZRetract = 1
            .ZApproach = 0.25
            .ZTop = 0.1
            .ZStep = 0.1
            .ZDepth = 0
            .PlungeR = 5
            .FeedR = 25
        End With
    End Sub
    ''' <summary>
    ''' Resets script coloring and reallocates ScriptColors, dropping any in-memory changes to it;
    ''' it can be called alone to restore only the script palette.
    ''' </summary>
    Sub GetDefaultScriptColorSettings()
        With CurCFG
            .EnableScriptColoring = True
            ' ReDim without Preserve allocates nine zeroed slots, 0 to 8, before the
            ' ElementType-indexed assignments fill slots 0 to 7.
            ReDim .ScriptColors(8)
            .ScriptColors(ElementType.NOTHING) = ColorToLong(Color.Black)
            .ScriptColors(ElementType.FUNCTION_KEYWORD) = ColorToLong(Color.Blue)
            ' FUNCTION_NAME and VARIABLES are set from raw Long literals rather than through
            ' ColorToLong.
            .ScriptColors(ElementType.FUNCTION_NAME) = CLng(&H5499B3)
            .ScriptColors(ElementType.STRING_LITERAL) = ColorToLong(Color.Chocolate)
            .ScriptColors(ElementType.NUMBERS) = ColorToLong(Color.Firebrick)
            .ScriptColors(ElementType.COMMENT) = ColorToLong(Color.LimeGreen)
            .ScriptColors(ElementType.VARIABLES) = CLng(&H8000FF)
            .ScriptColors(ElementType.BRACKETS) = ColorToLong(Color.White)
        End With
    End Sub
    ''' <summary>
    ''' Sets every cl* render color in PREFS except clDefaultColor, which GetDefaultSettings
    ''' handles; it can be called alone to restore only the render colors.
    ''' </summary>
    Sub GetDefaultColorSettings()
        With PREFS
            .clArcCCWColor = CLng(&HFF8000)
            .clArcCWColor = CLng(&HFF00&)
            .clBackColor = CLng(&HFFFFFF)
            .clCrossHair = CLng(&H0&)
            .clEndPoints = CLng(&HBFBFBF)
            .clGrid = CLng(&H7F7F7F)
            .clLineColor = CLng(&H7F7F7F)
            .clObjectSnap = CLng(&H8080&)
            .clPointColor = CLng(&HFF&)
            .clSelected = CLng(&HFF0000)
            .clStartPoints = CLng(&HFF00&)
            .clZeroColor = CLng(&H3F3F3F)
            .clPreview = CLng(&H0&)
            .clThemeColor1 = CLng(&HCACAB7)
            .clThemeColor2 = CLng(&HE6E6D8)
            .clThemeColor3 = CLng(&HE6E6D8)
            .clThemeTextColor = CLng(&H0&)
        End With
    End Sub
    ''' <summary>
    ''' Fills SPNConfig 1 to 5 with speed 50 and axis codes 3, 5, 1, 0 and 4, reversing the first
    ''' two. These differ from the fallbacks LoadProgramSettings uses for missing keys (axes 3, 4,
    ''' 1, 0 and 5, speed 20, not reversed), and GetDefaultSettings does not call this routine.
    ''' </summary>
    Public Sub GetDefault3DconnexionSettings()
        With SPNConfig(1)
            .Reversed = True
            .Speed = 50
            .Axis = 3
        End With
        With SPNConfig(2)
            .Reversed = True
            .Speed = 50
            .Axis = 5
        End With
        With SPNConfig(3)
            .Reversed = False
            .Speed = 50
            .Axis = 1
        End With
        With SPNConfig(4)
            .Reversed = False
            .Speed = 50
            .Axis = 0
        End With
        With SPNConfig(5)
            .Reversed = False
            .Speed = 50
            .Axis = 4
        End With
    End Sub
    ''' <summary>
    ''' Overwrites each in-memory field only when a non-empty value is stored, so the defaults from
    ''' GetDefaultSettings must already be in place. The navigation entries are the exception: they
    ''' are always assigned, from inline fallbacks. DXFLayers(0) and DXFColors are set at the end on
    ''' every run. Enum.Parse, CInt and CLng raise exceptions on malformed stored text, and none are
    ''' caught here.
    ''' </summary>
    Sub LoadProgramSettings()
        Dim lCapt As String
        Dim lData As String

#Region "Preferences_Viewport"
        ' Every GetSetting call passes an empty default, so an absent key returns "" and the If
        ' test skips the assignment; a key saved with an empty value is treated the same way.
        lCapt = "Preferences_Viewport"
        lData = GetSetting("SketchNC.v1", lCapt, "Grid X", "")
        ' Val reads the leading number, with a period as decimal separator, and ignores the rest:
        ' "0.25" gives 0.25, "12abc" gives 12, and text with no leading number gives 0.
        If lData <> "" Then PREFS.GridX = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Grid Y", "")
        If lData <> "" Then PREFS.GridY = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Ortho angle", "")
        If lData <> "" Then PREFS.OrthoAngle = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Graphics smoothing", "")
        ' Booleans are stored as CInt values, with "-1" for True. CBool(Val("-1")) is True,
        ' CBool(Val("0")) is False, and any other nonzero number also reads as True.
        If lData <> "" Then PREFS.EnableViewSmoothing = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Mouse wheel reverse", "")
        If lData <> "" Then PREFS.MouseWheelDir = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Mouse wheel scaling", "")
        If lData <> "" Then PREFS.MouseWheelScale = CInt(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Point marker size", "")
        If lData <> "" Then PREFS.PointMarkerSize = CInt(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Picking distance", "")
        If lData <> "" Then PREFS.PickDistance = CInt(Val(lData))
#End Region
#Region "Preferences_Drawing"
        lCapt = "Preferences_Drawing"
        lData = GetSetting("SketchNC.v1", lCapt, "Auto save interval", "")
        If lData <> "" Then PREFS.AutoSaveInterval = CInt(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Default color style", "")
        If lData <> "" Then PREFS.DefaultColorType = CInt(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Default color", "")
        ' Color keys hold "&H" plus hex digits as written by SaveProgramSettings; Base16To10 turns
        ' that text back into the number that CLng stores.
        If lData <> "" Then PREFS.clDefaultColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Arc resolution", "")
        If lData <> "" Then PREFS.ArcResolution = Val(lData)
        ' This runs whether or not a key was found, so a value already in memory is normalized
        ' too: -25.7 becomes -25 after Fix, then 25 after Abs.
        PREFS.ArcResolution = Math.Abs(Fix(PREFS.ArcResolution))
        lData = GetSetting("SketchNC.v1", lCapt, "Arc fit tolerance", "")
        If lData <> "" Then PREFS.ArcFitTolerance = Val(lData)
        PREFS.ArcFitTolerance = Math.Abs(Fix(PREFS.ArcFitTolerance))
        lData = GetSetting("SketchNC.v1", lCapt, "Old pocketing method", "")
        If lData <> "" Then PREFS.PocketingMethod = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Create geometry as group", "")
        If lData <> "" Then PREFS.CreateAsGroup = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Sketch minimum length", "")
        If lData <> "" Then PREFS.SketchMinLength = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Dimension precision linear", "")
        If lData <> "" Then PREFS.DimensionPrecisionLinear = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Dimension precision angle", "")
        If lData <> "" Then PREFS.DimensionPrecisionAngle = Val(lData)
#End Region
#Region "Preferences_Colors"
        lCapt = "Preferences_Colors"
        lData = GetSetting("SketchNC.v1", lCapt, "Background color", "")
        If lData <> "" Then PREFS.clBackColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Zero lines color", "")
        If lData <> "" Then PREFS.clZeroColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Line color", "")
        If lData <> "" Then PREFS.clLineColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Arc cw color", "")
        If lData <> "" Then PREFS.clArcCWColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Arc ccw color", "")
        If lData <> "" Then PREFS.clArcCCWColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Point color", "")
        If lData <> "" Then PREFS.clPointColor = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Selection color", "")
        If lData <> "" Then PREFS.clSelected = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Start points color", "")
        If lData <> "" Then PREFS.clStartPoints = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Grid color", "")
        If lData <> "" Then PREFS.clGrid = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Crosshair color", "")
        If lData <> "" Then PREFS.clCrossHair = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "End points color", "")
        If lData <> "" Then PREFS.clEndPoints = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Object snaps color", "")
        If lData <> "" Then PREFS.clObjectSnap = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Command preview color", "")
        If lData <> "" Then PREFS.clPreview = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Theme color 1", "")
        If lData <> "" Then PREFS.clThemeColor1 = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Theme color 2", "")
        If lData <> "" Then PREFS.clThemeColor2 = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Theme color 3", "")
        If lData <> "" Then PREFS.clThemeColor3 = CLng(Base16To10(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Theme text color", "")
        If lData <> "" Then PREFS.clThemeTextColor = CLng(Base16To10(lData))
#End Region
#Region "Preferences_Cleanup"
        lCapt = "Preferences_Cleanup"
        lData = GetSetting("SketchNC.v1", lCapt, "Heal gaps", "")
        If lData <> "" Then PREFS.bHealGaps = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Remove zero length objects", "")
        If lData <> "" Then PREFS.bRemoveZeroLength = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Remove duplicate objects", "")
        If lData <> "" Then PREFS.bRemoveDuplicate = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Remove colinear objects", "")
        If lData <> "" Then PREFS.bRemoveColinear = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Rechain geometry", "")
        If lData <> "" Then PREFS.bReChainGeometry = CBool(Val(lData))
        lData = GetSetting("SketchNC.v1", lCapt, "Max gap distance", "")
        If lData <> "" Then PREFS.MaxGapDistance = Val(lData)
        lData = GetSetting("SketchNC.v1", lCapt, "Colinear tolerance", "")
        If lData <> "" Then PREFS.ColinearTolerance = Val(lData)
        ' Same normalization as ArcResolution: a stored 10.6 becomes 10.
        PREFS.ColinearTolerance = Math.Abs(Fix(PREFS.ColinearTolerance))
#End Region
        ' This With block spans the rest of the method, but the G-Code and navigation sections
        ' name PosT and SPNConfig explicitly, so only dot-prefixed names refer to CurCFG.
        With CurCFG
#Region "Viewport"
            lCapt = "Viewport"
            lData = GetSetting("SketchNC.v1", lCapt, "Grid on", "")
            If lData <> "" Then .GridON = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Snap on", "")
            If lData <> "" Then .SnapOn = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Window Snap", "")
            ' Expects a WindowSnapEnum member name as saved by ToString, such as "Right".
            ' Enum.Parse is case-sensitive, also accepts a numeric string, and throws on an
            ' unknown name.
            If lData <> "" Then .WindowSnap = CType(System.Enum.Parse(GetType(WindowSnapEnum), lData), WindowSnapEnum)
            lData = GetSetting("SketchNC.v1", lCapt, "Object snap on", "")
            If lData <> "" Then .OSnapOn = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Show which points", "")
            If lData <> "" Then .ShowWhichPoints = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "View arc centers", "")
            If lData <> "" Then .ViewArcCenters = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "View start points when selected", "")
            If lData <> "" Then .ViewStartPointsWhenSelected = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "View all points when selected", "")
            If lData <> "" Then .ViewAllPointsWhenSelected = CBool(Val(lData))
#End Region
#Region "Fonts"
            lCapt = "Fonts"
            lData = GetSetting("SketchNC.v1", lCapt, "Font Folders", "")
            ' The folder list is replaced only when the key is non-empty; otherwise FontFolders
            ' keeps the two-slot default array.
            If lData <> "" Then
                ' Splits on the literal two characters "^M", not a line break, matching the Join
                ' in SaveProgramSettings; a path containing "^M" would split into two entries.
                .FontFolders = Split(lData, "^M")
                ' CheckFontFolders runs only after a stored list replaces the array, never for the
                ' default list.
                CheckFontFolders()
            End If
#End Region
#Region "Commands"
            ' Command options share one Commands section, with "Command_Option" key names that
            ' keep different commands' options apart.
            lCapt = "Commands"
            'general
            lData = GetSetting("SketchNC.v1", lCapt, "General_Copy geometry", "")
            If lData <> "" Then .CopyGeometry = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "General_Mark center points", "")
            If lData <> "" Then .MarkCenter = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "General_Move center points", "")
            If lData <> "" Then .MoveCenter = CBool(Val(lData))
            'dogbone
            lData = GetSetting("SketchNC.v1", lCapt, "Dogbone_Dogbone radius", "")
            If lData <> "" Then .DogBoneRadius = Val(lData)
            'offset entity
            lData = GetSetting("SketchNC.v1", lCapt, "Offset_Offset distance", "")
            If lData <> "" Then .OffsetDistance = Val(lData)
            'pocket
            lData = GetSetting("SketchNC.v1", lCapt, "Pocket_Tool diameter", "")
            If lData <> "" Then .PocketToolDiameter = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Pocket_Stepover", "")
            If lData <> "" Then .PocketStepover = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Pocket_Finish amount", "")
            If lData <> "" Then .PocketFinishAmount = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Pocket_Direction", "")
            If lData <> "" Then .PocketDirection = CInt(Val(lData))
            'join
            lData = GetSetting("SketchNC.v1", lCapt, "Profile join_Curve boolean type", "")
            If lData <> "" Then .ProfileBoolean = CInt(Val(lData))
            'perimeter polygon
            lData = GetSetting("SketchNC.v1", lCapt, "Polygon_Polygon sides", "")
            If lData <> "" Then .NumPolygonSides = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Polygon_Polygon from radius", "")
            If lData <> "" Then .PolygonFromRadius = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Polygon_Sides length", "")
            If lData <> "" Then .PolygonSidesLength = Val(lData)
            'lead
            lData = GetSetting("SketchNC.v1", lCapt, "Lead_Arrow width", "")
            If lData <> "" Then .LeadArrowWidth = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Lead_Arrow length", "")
            If lData <> "" Then .LeadArrowLength = Val(lData)
            'straight slot
            lData = GetSetting("SketchNC.v1", lCapt, "Straight Slot_Slot Width", "")
            If lData <> "" Then .StraightSlotWidth = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end type", "")
            ' Val returns a Double that CType converts to the enum, so a stored "1" gives SQUARE;
            ' a number matching no member still converts, since enums hold undefined values.
            If lData <> "" Then .StraightSlotEndType = CType(Val(lData), SlotEndType)
            lData = GetSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end ref point", "")
            If lData <> "" Then .StraightSlotEndRefPoint = CType(Val(lData), SlotEndRefPoint)
            lData = GetSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end radius", "")
            If lData <> "" Then .StraightSlotEndRadius = Val(lData)
            'circular Slot
            lData = GetSetting("SketchNC.v1", lCapt, "Circular Slot_Base radius", "")
            If lData <> "" Then .CircularSlotBaseRadius = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Circular Slot_Slot width", "")
            If lData <> "" Then .CircularSlotWidth = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end type", "")
            If lData <> "" Then .CircularSlotEndType = CType(Val(lData), SlotEndType)
            lData = GetSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end ref point", "")
            If lData <> "" Then .CircularSlotEndRefPoint = CType(Val(lData), SlotEndRefPoint)
            lData = GetSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end radius", "")
            If lData <> "" Then .CircularSlotEndRadius = Val(lData)
            'points on entity
            lData = GetSetting("SketchNC.v1", lCapt, "Points on entity_By length", "")
            If lData <> "" Then .PointsOnEntityByLength = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Points on entity_Length", "")
            If lData <> "" Then .PointsOnEntityLength = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Points on entity_Number", "")
            If lData <> "" Then .PointsOnEntityNumber = Val(lData)
            'text
            lData = GetSetting("SketchNC.v1", lCapt, "Draw text_Font name", "")
            ' The font name is taken exactly as stored; an empty stored name keeps "Default".
            If lData <> "" Then .DrawTextFontName = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Draw text_Height", "")
            If lData <> "" Then .DrawTextHeight = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Draw text_Mirror", "")
            If lData <> "" Then .DrawTextMirror = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Draw text_Spacing", "")
            If lData <> "" Then .DrawTextSpacing = Val(lData)
            'rasterize
            lData = GetSetting("SketchNC.v1", lCapt, "Rasterize_Stepover", "")
            If lData <> "" Then .RasterStepover = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Rasterize_Angle", "")
            If lData <> "" Then .RasterAngle = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Rasterize_Direction", "")
            ' Numeric codes are matched first. Any other text goes to Enum.Parse as a member name,
            ' which is the form SaveProgramSettings writes through ToString.
            If lData <> "" Then
                Select Case lData
                    Case "0"
                        .RasterDirection = RasterDirectionType.BIDIRECTIONAL
                    Case "1"
                        .RasterDirection = RasterDirectionType.LEFT_TO_RIGHT
                    Case "2"
                        .RasterDirection = RasterDirectionType.RIGHT_TO_LEFT
                    Case Else
                        ' Enum.Parse also accepts other numeric strings, such as "5", as undefined
                        ' values; text that is neither numeric nor a member name throws.
                        .RasterDirection = CType(System.Enum.Parse(GetType(RasterDirectionType), lData), RasterDirectionType)
                End Select
            End If
            'boundingrectangle
            lData = GetSetting("SketchNC.v1", lCapt, "Bounding rectangle_Angle", "")
            If lData <> "" Then .BoundingRectangleAngle = Val(lData)
            'rectangle
            lData = GetSetting("SketchNC.v1", lCapt, "Rectangle_Width", "")
            If lData <> "" Then .RectangleWidth = Val(lData)
            'vcarve command
            lData = GetSetting("SketchNC.v1", lCapt, "VCarve_Tool type", "")
            ' IsNumeric sends numeric text to the two known codes, so a numeric value other than 0
            ' or 1, such as "2", leaves VCarveToolType unchanged. Non-numeric text is parsed as a
            ' member name, the form SaveProgramSettings writes.
            If lData <> "" Then
                If IsNumeric(lData) Then
                    If Val(lData) = 0 Then
                        .VCarveToolType = VCarveToolEnum.VBIT
                    ElseIf Val(lData) = 1 Then
                        .VCarveToolType = VCarveToolEnum.BALLNOSE
                    End If
                Else
                    .VCarveToolType = CType(System.Enum.Parse(GetType(VCarveToolEnum), lData), VCarveToolEnum)
                End If
            End If
            lData = GetSetting("SketchNC.v1", lCapt, "VCarve_Tool angle", "")
            If lData <> "" Then .VCarveToolAngle = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "VCarve_Tool diameter", "")
            If lData <> "" Then .VCarveToolDiameter = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "VCarve_Step length", "")
            If lData <> "" Then .VCarveStepLength = Val(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "VCarve_Which side", "")
            ' Saved through RegionalFormat and read back with Val then CInt, so a stored "3" gives
            ' 3, which is VCarveWhichSideEnum.INSIDE.
            If lData <> "" Then .VCarveWhichSide = CInt(Val(lData))
            'fit arc
            lData = GetSetting("SketchNC.v1", lCapt, "Fit Arc Max Radius", "")
            If lData <> "" Then .FitArcMaxRadius = Val(lData)
            'unify chain direction
            lData = GetSetting("SketchNC.v1", lCapt, "Unify Chain Direction", "")
            ' Expects "None", "CW" or "CCW" as saved by ToString; Enum.Parse also accepts "1" for
            ' CW.
            If lData <> "" Then .UnifyDir = CType(System.Enum.Parse(GetType(ChainDirEnum), lData), ChainDirEnum)
#End Region
#Region "Renumber"
            lCapt = "Renumber"
            'renumber command
            lData = GetSetting("SketchNC.v1", lCapt, "All", "")
            If lData <> "" Then .Renumber_All = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Remove", "")
            If lData <> "" Then .Renumber_Remove = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Goto Only", "")
            If lData <> "" Then .Renumber_GotoOnly = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "All But Blank", "")
            If lData <> "" Then .Renumber_AllButBlank = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Existing", "")
            If lData <> "" Then .Renumber_Existing = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Start Block", "")
            If lData <> "" Then .Renumber_StartBlockNumber = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Increment Block", "")
            If lData <> "" Then .Renumber_IncBlockNumber = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Max Digits", "")
            If lData <> "" Then .Renumber_BlockMaxDigits = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Add Space", "")
            If lData <> "" Then .Renumber_AddSpaces = CBool(Val(lData))
#End Region

#Region "G-Code"
            ' These keys come from the G-Code Settings part of SaveProgramSettings and go into
            ' PosT, not CurCFG, even though this code sits inside With CurCFG.
            lCapt = "G-Code Settings"
            lData = GetSetting("SketchNC.v1", lCapt, "Decimals", "")
            If lData <> "" Then PosT.Decimals = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Three Axis Output", "")
            If lData <> "" Then PosT.ThreeAxisOutput = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Incremental Output", "")
            If lData <> "" Then PosT.IncrementalOutput = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Center Absolute", "")
            If lData <> "" Then PosT.CenterAbsolute = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Center As R", "")
            If lData <> "" Then PosT.CenterAsR = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Cut Start Code", "")
            ' Code strings are stored verbatim. Because an empty value reads as absent, a cleared
            ' code string keeps whatever PosT held before loading, which after GetDefaultSettings
            ' is empty.
            If lData <> "" Then PosT.CutStartCode = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Cut End Code", "")
            If lData <> "" Then PosT.CutEndCode = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Header", "")
            If lData <> "" Then PosT.GHeader = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Footer", "")
            If lData <> "" Then PosT.GFooter = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Tool Change Code", "")
            If lData <> "" Then PosT.ToolChangeCode = lData
            'Get numbering properties
            lData = GetSetting("SketchNC.v1", lCapt, "Number Style", "")
            If lData <> "" Then PosT.NumStyle = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Number Comments", "")
            If lData <> "" Then PosT.NumComments = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Number Max Digits", "")
            If lData <> "" Then PosT.NumMaxDigits = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Number First Block", "")
            If lData <> "" Then PosT.NumFirstBlock = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Number Block Increment", "")
            If lData <> "" Then PosT.NumBlockInc = CInt(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Add Spaces", "")
            If lData <> "" Then PosT.AddSpaces = CBool(Val(lData))
            'Get Address Colors
            GetAddressColors()
#End Region
#Region "Editor_Settings"
            ' GetAddressColors, called just above, runs before the Address Color keys below are
            ' read, so stored address colors are applied after it.
            lCapt = "Editor Settings"
            lData = GetSetting("SketchNC.v1", lCapt, "Font Name", "")
            If lData <> "" Then .Editor_FontName = lData
            lData = GetSetting("SketchNC.v1", lCapt, "Font Size", "")
            ' CInt is applied to the raw text, unlike the Val-based reads elsewhere: "11" gives
            ' 11, but non-numeric text raises an InvalidCastException instead of becoming 0.
            ' Colorize Size Limit below is read the same way.
            If lData <> "" Then .Editor_FontSize = CInt(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Font Bold", "")
            If lData <> "" Then .Editor_FontBold = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Font Italic", "")
            If lData <> "" Then .Editor_FontItalic = CBool(Val(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Font Color", "")
            If lData <> "" Then .Editor_FontColor = CLng(Base16To10(lData))
            lData = GetSetting("SketchNC.v1", lCapt, "Colorize Size Limit", "")
            If lData <> "" Then .Editor_ColorizeSizeLimit = CInt(lData)
            lData = GetSetting("SketchNC.v1", lCapt, "Colorize Enable", "")
            If lData <> "" Then .Editor_ColorizeEnable = CBool(Val(lData))
            'Get address colors
            For i As Integer = 1 To 30
                lData = GetSetting("SketchNC.v1", lCapt, "Address Color " & Format(i, "00"), "")
                ' Stored values carry a trailing "&" after the hex digits, which the other color
                ' keys lack; Base16To10 receives the text exactly as stored.
                If lData <> "" Then editColors(i) = CLng(Base16To10(lData))
            Next
#End Region
#Region "3Dconnexion"
            ' Unlike every other section, these reads assign unconditionally, with the fallback
            ' given as GetSetting's default argument. A missing key therefore resets the field to
            ' that fallback (the listed axis, speed 20, not reversed) instead of leaving the
            ' current value.
            lCapt = "3Dconnexion"
            SPNConfig(1).Axis = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Pan LR Axis", "3")))
            SPNConfig(1).Speed = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Pan LR Speed", "20")))
            ' CLng of the raw text, then a nonzero test: a saved True is "-1", so CLng gives -1
            ' and Reversed becomes True; non-numeric text raises an exception.
            SPNConfig(1).Reversed = CLng(GetSetting("SketchNC.v1", lCapt, "Pan LR Reversed", "0")) <> 0
            SPNConfig(2).Axis = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Pan UD Axis", "4")))
            SPNConfig(2).Speed = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Pan UD Speed", "20")))
            SPNConfig(2).Reversed = CLng(GetSetting("SketchNC.v1", lCapt, "Pan UD Reversed", "0")) <> 0
            SPNConfig(3).Axis = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Spin Axis", "1")))
            SPNConfig(3).Speed = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Spin Speed", "20")))
            SPNConfig(3).Reversed = CLng(GetSetting("SketchNC.v1", lCapt, "Spin Reversed", "0")) <> 0
            SPNConfig(4).Axis = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Tilt Axis", "0")))
            SPNConfig(4).Speed = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Tilt Speed", "20")))
            SPNConfig(4).Reversed = CLng(GetSetting("SketchNC.v1", lCapt, "Tilt Reversed", "0")) <> 0
            SPNConfig(5).Axis = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Zoom Axis", "5")))
            SPNConfig(5).Speed = CInt(Val(GetSetting("SketchNC.v1", lCapt, "Zoom Speed", "20")))
            SPNConfig(5).Reversed = CLng(GetSetting("SketchNC.v1", lCapt, "Zoom Reversed", "0")) <> 0
#End Region

            'set default layers (temp)
            DXFLayers(0).GSettings = defLayer

            'init colors
            DXFColors = {"&H000000", "&HFF0000", "&HFFFF00", "&H00FF00", "&H00FFFF", "&H0000FF", "&HFF00FF", "&HFFFFFF", "&H414141", "&H808080", "&HFF0000", "&HFFAAAA", "&HBD0000", "&HBD7E7E", "&H810000", "&H815656", "&H680000", "&H684545", "&H4F0000", "&H4F3535", "&HFF3F00", "&HFFBFAA", "&HBD2E00", "&HBD8D7E", "&H811F00", "&H816056", "&H681900", "&H684E45", "&H4F1300", "&H4F3B35", "&HFF7F00", "&HFFD4AA", "&HBD5E00", "&HBD9D7E", "&H814000", "&H816B56", "&H683400", "&H685645", "&H4F2700", "&H4F4235", "&HFFBF00", "&HFFEAAA", "&HBD8D00", "&HBDAD7E", "&H816000", "&H817656", "&H684E00", "&H685F45", "&H4F3B00", "&H4F4935", "&HFFFF00", "&HFFFFAA", "&HBDBD00", "&HBDBD7E", "&H818100", "&H818156", "&H686800", "&H686845", "&H4F4F00", "&H4F4F35", "&HBFFF00", "&HEAFFAA", "&H8DBD00", "&HADBD7E", "&H608100", "&H768156", "&H4E6800", "&H5F6845", "&H3B4F00", "&H494F35", "&H7FFF00", "&HD4FFAA", "&H5EBD00", "&H9DBD7E", "&H408100", "&H6B8156", "&H346800", "&H566845", "&H274F00", "&H424F35", "&H3FFF00", "&HBFFFAA", "&H2EBD00", "&H8DBD7E", "&H1F8100", "&H608156", "&H196800", "&H4E6845", "&H134F00", "&H3B4F35", "&H00FF00", "&HAAFFAA", "&H00BD00", "&H7EBD7E", "&H008100", "&H568156", "&H006800", "&H456845", "&H004F00", "&H354F35", "&H00FF3F", "&HAAFFBF", "&H00BD2E", "&H7EBD8D", "&H00811F", "&H568160", "&H006819", "&H45684E", "&H004F13", "&H354F3B", "&H00FF7F", "&HAAFFD4", "&H00BD5E", "&H7EBD9D", "&H008140", "&H56816B", "&H006834", "&H456856", "&H004F27", "&H354F42", "&H00FFBF", "&HAAFFEA", "&H00BD8D", "&H7EBDAD", "&H008160", "&H568176", "&H00684E", "&H45685F", "&H004F3B", "&H354F49", "&H00FFFF", "&HAAFFFF", "&H00BDBD", "&H7EBDBD", "&H008181", "&H568181", "&H006868", "&H456868", "&H004F4F", "&H354F4F", "&H00BFFF", "&HAAEAFF", "&H008DBD", "&H7EADBD", "&H006081", "&H567681", "&H004E68", "&H455F68", "&H003B4F", "&H35494F", "&H007FFF", "&HAAD4FF", "&H005EBD", "&H7E9DBD", "&H004081", "&H566B81", "&H003468", "&H455668", "&H00274F", "&H35424F", "&H003FFF", "&HAABFFF", "&H002EBD", "&H7E8DBD", "&H001F81", "&H566081", "&H001968", "&H454E68", "&H00134F", "&H353B4F", "&H0000FF", "&HAAAAFF", "&H0000BD", "&H7E7EBD", "&H000081", "&H565681", "&H000068", "&H454568", "&H00004F", "&H35354F", "&H3F00FF", "&HBFAAFF", "&H2E00BD", "&H8D7EBD", "&H1F0081", "&H605681", "&H190068", "&H4E4568", "&H13004F", "&H3B354F", "&H7F00FF", "&HD4AAFF", "&H5E00BD", "&H9D7EBD", "&H400081", "&H6B5681", "&H340068", "&H564568", "&H27004F", "&H42354F", "&HBF00FF", "&HEAAAFF", "&H8D00BD", "&HAD7EBD", "&H600081", "&H765681", "&H4E0068", "&H5F4568", "&H3B004F", "&H49354F", "&HFF00FF", "&HFFAAFF", "&HBD00BD", "&HBD7EBD", "&H810081", "&H815681", "&H680068", "&H684568", "&H4F004F", "&H4F354F", "&HFF00BF", "&HFFAAEA", "&HBD008D", "&HBD7EAD", "&H810060", "&H815676", "&H68004E", "&H68455F", "&H4F003B", "&H4F3549", "&HFF007F", "&HFFAAD4", "&HBD005E", "&HBD7E9D", "&H810040", "&H81566B", "&H680034", "&H684556", "&H4F0027", "&H4F3542", "&HFF003F", "&HFFAABF", "&HBD002E", "&HBD7E8D", "&H81001F", "&H815660", "&H680019", "&H68454E", "&H4F0013", "&H4F353B", "&H333333", "&H505050", "&H696969", "&H828282", "&HBEBEBE", "&HFFFFFF"}
        End With
    End Sub
    ''' <summary>
    ''' Writes every persisted field back under the section and key names LoadProgramSettings reads.
    ''' Registry value names ignore case, so "Arc CW color" written here matches "Arc cw color" read
    ''' there. DXFColors, defLayer and the script color settings are not written.
    ''' </summary>
    Sub SaveProgramSettings()
        Dim lCapt As String

        ' In the PREFS section, fractional numbers go through RegionalFormat, whole-number
        ' tolerances through Fix, booleans through CInt, and colors through Base10To16 with 8
        ' digits.
        With PREFS
#Region "Preferences_Viewport"
            lCapt = "Preferences_Viewport"
            SaveSetting("SketchNC.v1", lCapt, "Grid X", RegionalFormat(.GridX))
            SaveSetting("SketchNC.v1", lCapt, "Grid Y", RegionalFormat(.GridY))
            SaveSetting("SketchNC.v1", lCapt, "Ortho angle", RegionalFormat(.OrthoAngle))
            ' CInt(True) is -1, so True is stored as "-1" and False as "0", which
            ' LoadProgramSettings reads back with CBool(Val(...)).
            SaveSetting("SketchNC.v1", lCapt, "Graphics smoothing", CStr(CInt(.EnableViewSmoothing)))
            SaveSetting("SketchNC.v1", lCapt, "Mouse wheel reverse", CStr(CInt(.MouseWheelDir)))
            SaveSetting("SketchNC.v1", lCapt, "Mouse wheel scaling", CStr(.MouseWheelScale))
            SaveSetting("SketchNC.v1", lCapt, "Point marker size", CStr(.PointMarkerSize))
            SaveSetting("SketchNC.v1", lCapt, "Picking distance", CStr(.PickDistance))
#End Region
#Region "Preferences_Drawing"
            lCapt = "Preferences_Drawing"
            SaveSetting("SketchNC.v1", lCapt, "Auto save interval", CStr(.AutoSaveInterval))
            SaveSetting("SketchNC.v1", lCapt, "Default color style", CStr(.DefaultColorType))
            ' Color text is "&H" plus the 8-digit Base10To16 form, the same shape
            ' LoadProgramSettings passes to Base16To10.
            SaveSetting("SketchNC.v1", lCapt, "Default color", "&H" & Base10To16(.clDefaultColor, 8))
            ' Fix drops any fraction before writing, matching the Abs(Fix()) applied on load; for
            ' example, 25.9 is written as "25".
            SaveSetting("SketchNC.v1", lCapt, "Arc resolution", CStr(Fix(.ArcResolution)))
            SaveSetting("SketchNC.v1", lCapt, "Arc fit tolerance", CStr(Fix(.ArcFitTolerance)))
            SaveSetting("SketchNC.v1", lCapt, "Create geometry as group", CStr(CInt(.CreateAsGroup)))
            SaveSetting("SketchNC.v1", lCapt, "Old pocketing method", CStr(CInt(.PocketingMethod)))
            SaveSetting("SketchNC.v1", lCapt, "Sketch minimum length", RegionalFormat(.SketchMinLength))
            'cleanup
            SaveSetting("SketchNC.v1", lCapt, "Dimension precision linear", RegionalFormat(.DimensionPrecisionLinear, ""))
            SaveSetting("SketchNC.v1", lCapt, "Dimension precision angle", RegionalFormat(.DimensionPrecisionAngle, ""))
#End Region
#Region "Preferences_Colors"
            lCapt = "Preferences_Colors"
            SaveSetting("SketchNC.v1", lCapt, "Background color", "&H" & Base10To16(.clBackColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Zero lines color", "&H" & Base10To16(.clZeroColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Line color", "&H" & Base10To16(.clLineColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Arc CW color", "&H" & Base10To16(.clArcCWColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Arc CCW color", "&H" & Base10To16(.clArcCCWColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Point color", "&H" & Base10To16(.clPointColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Selection color", "&H" & Base10To16(.clSelected, 8))
            SaveSetting("SketchNC.v1", lCapt, "Start points color", "&H" & Base10To16(.clStartPoints, 8))
            SaveSetting("SketchNC.v1", lCapt, "Grid color", "&H" & Base10To16(.clGrid, 8))
            SaveSetting("SketchNC.v1", lCapt, "Crosshair color", "&H" & Base10To16(.clCrossHair, 8))
            SaveSetting("SketchNC.v1", lCapt, "End points color", "&H" & Base10To16(.clEndPoints, 8))
            SaveSetting("SketchNC.v1", lCapt, "Object snaps color", "&H" & Base10To16(.clObjectSnap, 8))
            SaveSetting("SketchNC.v1", lCapt, "Command preview color", "&H" & Base10To16(.clPreview, 8))
            SaveSetting("SketchNC.v1", lCapt, "Theme color 1", "&H" & Base10To16(.clThemeColor1, 8))
            SaveSetting("SketchNC.v1", lCapt, "Theme color 2", "&H" & Base10To16(.clThemeColor2, 8))
            SaveSetting("SketchNC.v1", lCapt, "Theme color 3", "&H" & Base10To16(.clThemeColor3, 8))
            SaveSetting("SketchNC.v1", lCapt, "Theme text color", "&H" & Base10To16(.clThemeTextColor, 8))
#End Region
#Region "Preferences_Cleanup"
            ' cleanup prefs
            lCapt = "Preferences_Cleanup"
            SaveSetting("SketchNC.v1", lCapt, "Heal gaps", CStr(CInt(.bHealGaps)))
            SaveSetting("SketchNC.v1", lCapt, "Remove zero length objects", CStr(CInt(.bRemoveZeroLength)))
            SaveSetting("SketchNC.v1", lCapt, "Remove duplicate objects", CStr(CInt(.bRemoveDuplicate)))
            SaveSetting("SketchNC.v1", lCapt, "Remove colinear objects", CStr(CInt(.bRemoveColinear)))
            SaveSetting("SketchNC.v1", lCapt, "Rechain geometry", CStr(CInt(.bReChainGeometry)))
            SaveSetting("SketchNC.v1", lCapt, "Max gap distance", RegionalFormat(.MaxGapDistance))
            ' Written as a truncated whole number, so 10.6 becomes "10".
            SaveSetting("SketchNC.v1", lCapt, "Colinear tolerance", CStr(Fix(.ColinearTolerance)))
#End Region
        End With

#Region "Configurations"
        ' This region also writes editColors, which is not a CurCFG member even though it is saved
        ' inside this With block.
        With CurCFG
#Region "Viewport"
            lCapt = "Viewport"
            SaveSetting("SketchNC.v1", lCapt, "Grid on", CStr(CInt(.GridON)))
            SaveSetting("SketchNC.v1", lCapt, "Snap on", CStr(CInt(.SnapOn)))
            ' Writes the member name, such as "Right", which is the form Enum.Parse expects on
            ' load.
            SaveSetting("SketchNC.v1", lCapt, "Window Snap", .WindowSnap.ToString)
            SaveSetting("SketchNC.v1", lCapt, "View arc centers", CStr(CInt(.ViewArcCenters)))
            SaveSetting("SketchNC.v1", lCapt, "View start points when selected", CStr(CInt(.ViewStartPointsWhenSelected)))
            SaveSetting("SketchNC.v1", lCapt, "View all points when selected", CStr(CInt(.ViewAllPointsWhenSelected)))
            SaveSetting("SketchNC.v1", lCapt, "Object snap on", CStr(CInt(.OSnapOn)))
            SaveSetting("SketchNC.v1", lCapt, "Show which points", CStr(.ShowWhichPoints))
#End Region
#Region "Fonts"
            lCapt = "Fonts"
            ' Joins the folders with the literal "^M" separator that LoadProgramSettings splits
            ' on; an unset slot contributes an empty entry.
            SaveSetting("SketchNC.v1", lCapt, "Font Folders", Join(.FontFolders, "^M"))
#End Region
#Region "Commands"
            'commands params
            lCapt = "Commands"
            'general
            SaveSetting("SketchNC.v1", lCapt, "General_Copy geometry", CStr(CInt(.CopyGeometry)))
            SaveSetting("SketchNC.v1", lCapt, "General_Mark center points", CStr(CInt(.MarkCenter)))
            SaveSetting("SketchNC.v1", lCapt, "General_Move center points", CStr(CInt(.MoveCenter)))
            'Change radius of corners
            SaveSetting("SketchNC.v1", lCapt, "Dogbone_Dogbone radius", RegionalFormat(.DogBoneRadius))
            'offset entity
            SaveSetting("SketchNC.v1", lCapt, "Offset_Offset distance", RegionalFormat(.OffsetDistance))
            'pocket command
            SaveSetting("SketchNC.v1", lCapt, "Pocket_Tool diameter", RegionalFormat(.PocketToolDiameter))
            SaveSetting("SketchNC.v1", lCapt, "Pocket_Stepover", RegionalFormat(.PocketStepover))
            SaveSetting("SketchNC.v1", lCapt, "Pocket_Finish amount", RegionalFormat(.PocketFinishAmount))
            SaveSetting("SketchNC.v1", lCapt, "Pocket_Direction", CStr(.PocketDirection))
            'join
            SaveSetting("SketchNC.v1", lCapt, "Profile join_Curve boolean type", CStr(.ProfileBoolean))
            'perimeter polygon
            SaveSetting("SketchNC.v1", lCapt, "Polygon_Polygon sides", CStr(.NumPolygonSides))
            SaveSetting("SketchNC.v1", lCapt, "Polygon_Polygon from radius", CStr(CInt(.PolygonFromRadius)))
            SaveSetting("SketchNC.v1", lCapt, "Polygon_Sides length", CStr(.PolygonSidesLength))
            'lead
            SaveSetting("SketchNC.v1", lCapt, "Lead_Arrow width", RegionalFormat(.LeadArrowWidth))
            SaveSetting("SketchNC.v1", lCapt, "Lead_Arrow length", RegionalFormat(.LeadArrowLength))
            'straight slot
            SaveSetting("SketchNC.v1", lCapt, "Straight Slot_Slot Width", CStr(.StraightSlotWidth))
            ' CStr of an enum gives its number, so RADIUS is written as "0", which is what the
            ' CType(Val(...)) load expects.
            SaveSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end type", CStr(.StraightSlotEndType))
            SaveSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end ref point", CStr(.StraightSlotEndRefPoint))
            SaveSetting("SketchNC.v1", lCapt, "Straight Slot_Slot end radius", CStr(.StraightSlotEndRadius))
            'circular Slot
            SaveSetting("SketchNC.v1", lCapt, "Circular Slot_Base radius", CStr(.CircularSlotBaseRadius))
            SaveSetting("SketchNC.v1", lCapt, "Circular Slot_Slot width", CStr(.CircularSlotWidth))
            SaveSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end type", CStr(.CircularSlotEndType))
            SaveSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end ref point", CStr(.CircularSlotEndRefPoint))
            SaveSetting("SketchNC.v1", lCapt, "Circular Slot_Slot end radius", CStr(.CircularSlotEndRadius))
            'points on entity
            SaveSetting("SketchNC.v1", lCapt, "Points on entity_By length", CStr(CInt(.PointsOnEntityByLength)))
            SaveSetting("SketchNC.v1", lCapt, "Points on entity_Length", RegionalFormat(.PointsOnEntityLength, ""))
            SaveSetting("SketchNC.v1", lCapt, "Points on entity_Number", CStr(.PointsOnEntityNumber))
            'draw text
            SaveSetting("SketchNC.v1", lCapt, "Draw text_Font name", .DrawTextFontName)
            SaveSetting("SketchNC.v1", lCapt, "Draw text_Height", RegionalFormat(.DrawTextHeight))
            SaveSetting("SketchNC.v1", lCapt, "Draw text_Mirror", CStr(.DrawTextMirror))
            SaveSetting("SketchNC.v1", lCapt, "Draw text_Spacing", RegionalFormat(.DrawTextSpacing, "#0.00"))
            'rasterize command
            SaveSetting("SketchNC.v1", lCapt, "Rasterize_Stepover", RegionalFormat(.RasterStepover))
            SaveSetting("SketchNC.v1", lCapt, "Rasterize_Angle", RegionalFormat(.RasterAngle))
            ' Written as a member name such as "BIDIRECTIONAL"; the load accepts this form or the
            ' codes 0 to 2.
            SaveSetting("SketchNC.v1", lCapt, "Rasterize_Direction", .RasterDirection.ToString)
            'boundingrectangle
            SaveSetting("SketchNC.v1", lCapt, "Bounding rectangle_Angle", RegionalFormat(.BoundingRectangleAngle))
            'rectangle
            SaveSetting("SketchNC.v1", lCapt, "Rectangle_Width", RegionalFormat(.RectangleWidth))
            'vcarve command
            SaveSetting("SketchNC.v1", lCapt, "VCarve_Tool type", .VCarveToolType.ToString)
            ' The tool type above is written as a member name such as "VBIT". These numeric
            ' V-carve values go out through RegionalFormat and come back through Val.
            SaveSetting("SketchNC.v1", lCapt, "VCarve_Tool angle", RegionalFormat(.VCarveToolAngle))
            SaveSetting("SketchNC.v1", lCapt, "VCarve_Tool diameter", RegionalFormat(.VCarveToolDiameter))
            SaveSetting("SketchNC.v1", lCapt, "VCarve_Step length", RegionalFormat(.VCarveStepLength))
            ' The integer side code goes through RegionalFormat; on load, Val then CInt turn "2"
            ' back into 2, OUTSIDE.
            SaveSetting("SketchNC.v1", lCapt, "VCarve_Which side", RegionalFormat(.VCarveWhichSide))
            'fit arc
            SaveSetting("SketchNC.v1", lCapt, "Fit Arc Max Radius", RegionalFormat(.FitArcMaxRadius))
            'unify chain direction
            SaveSetting("SketchNC.v1", lCapt, "Unify Chain Direction", .UnifyDir.ToString)
#End Region
#Region "Renumber"
            lCapt = "Renumber"
            'renumber command
            SaveSetting("SketchNC.v1", lCapt, "All", CStr(CInt(.Renumber_All)))
            SaveSetting("SketchNC.v1", lCapt, "Remove", CStr(CInt(.Renumber_Remove)))
            SaveSetting("SketchNC.v1", lCapt, "Goto Only", CStr(CInt(.Renumber_GotoOnly)))
            SaveSetting("SketchNC.v1", lCapt, "All But Blank", CStr(CInt(.Renumber_AllButBlank)))
            SaveSetting("SketchNC.v1", lCapt, "Existing", CStr(CInt(.Renumber_Existing)))
            SaveSetting("SketchNC.v1", lCapt, "Start Block", CStr(.Renumber_StartBlockNumber))
            SaveSetting("SketchNC.v1", lCapt, "Increment Block", CStr(.Renumber_IncBlockNumber))
            SaveSetting("SketchNC.v1", lCapt, "Max Digits", CStr(.Renumber_BlockMaxDigits))
            SaveSetting("SketchNC.v1", lCapt, "Add Space", CStr(CInt(.Renumber_AddSpaces)))
#End Region
#Region "Editor_Settings"
            lCapt = "Editor Settings"
            SaveSetting("SketchNC.v1", lCapt, "Font Name", .Editor_FontName)
            SaveSetting("SketchNC.v1", lCapt, "Font Size", CStr(.Editor_FontSize))
            SaveSetting("SketchNC.v1", lCapt, "Font Bold", CStr(CInt(.Editor_FontBold)))
            SaveSetting("SketchNC.v1", lCapt, "Font Italic", CStr(CInt(.Editor_FontItalic)))
            SaveSetting("SketchNC.v1", lCapt, "Font Color", "&H" & Base10To16(.Editor_FontColor, 8))
            SaveSetting("SketchNC.v1", lCapt, "Colorize Size Limit", CStr(.Editor_ColorizeSizeLimit))
            SaveSetting("SketchNC.v1", lCapt, "Colorize Enable", CStr(CInt(.Editor_ColorizeEnable)))
            'Save address colors
            For i As Integer = 1 To 30
                ' Address colors 01 to 30 are written like the other colors but with a trailing
                ' "&" appended to the hex text.
                SaveSetting("SketchNC.v1", lCapt, "Address Color " & Format(i, "00"), "&H" & Base10To16(editColors(i), 8) & "&")
            Next
#End Region
        End With
#End Region

#Region "G-Code Settings"
        ' These PosT values are read back into PosT by the G-Code region of LoadProgramSettings.
        With PosT
            lCapt = "G-Code Settings"
            'save group output properties
            SaveSetting("SketchNC.v1", lCapt, "Decimals", CStr(.Decimals))
            SaveSetting("SketchNC.v1", lCapt, "Three Axis Output", CStr(CInt(.ThreeAxisOutput)))
            SaveSetting("SketchNC.v1", lCapt, "Incremental Output", CStr(CInt(.IncrementalOutput)))
            SaveSetting("SketchNC.v1", lCapt, "Center Absolute", CStr(CInt(.CenterAbsolute)))
            SaveSetting("SketchNC.v1", lCapt, "Center As R", CStr(CInt(.CenterAsR)))
            ' SaveSetting needs a string, so each code field that is Nothing is first replaced
            ' with "". The assignment also changes the PosT field itself, not just the text
            ' written.
            If IsNothing(.CutStartCode) Then .CutStartCode = ""
            SaveSetting("SketchNC.v1", lCapt, "Cut Start Code", .CutStartCode)
            If IsNothing(.CutEndCode) Then .CutEndCode = ""
            SaveSetting("SketchNC.v1", lCapt, "Cut End Code", .CutEndCode)
            If IsNothing(.GHeader) Then .GHeader = ""
            SaveSetting("SketchNC.v1", lCapt, "Header", .GHeader)
            If IsNothing(.GFooter) Then .GFooter = ""
            SaveSetting("SketchNC.v1", lCapt, "Footer", .GFooter)
            If IsNothing(.ToolChangeCode) Then .ToolChangeCode = ""
            SaveSetting("SketchNC.v1", lCapt, "Tool Change Code", .ToolChangeCode)
            'Save numbering properties
            SaveSetting("SketchNC.v1", lCapt, "Number Style", CStr(.NumStyle))
            ' Numbering flags use the same "-1"/"0" boolean form as every other section.
            SaveSetting("SketchNC.v1", lCapt, "Number Comments", CStr(CInt(.NumComments)))
            SaveSetting("SketchNC.v1", lCapt, "Number Max Digits", CStr(.NumMaxDigits))
            SaveSetting("SketchNC.v1", lCapt, "Number First Block", CStr(.NumFirstBlock))
            SaveSetting("SketchNC.v1", lCapt, "Number Block Increment", CStr(.NumBlockInc))
            SaveSetting("SketchNC.v1", lCapt, "Add Spaces", CStr(CInt(.AddSpaces)))
        End With
#End Region
#Region "3Dconnexion"
        ' Saves SPNConfig 1 to 5 under the same five key prefixes the load uses; slot 0 is not
        ' saved.
        lCapt = "3Dconnexion"
        SaveSetting("SketchNC.v1", lCapt, "Pan LR Axis", CStr(SPNConfig(1).Axis))
        SaveSetting("SketchNC.v1", lCapt, "Pan LR Speed", CStr(SPNConfig(1).Speed))
        ' Reversed is written as "-1" or "0", which the CLng(...) <> 0 test on load turns back
        ' into True or False.
        SaveSetting("SketchNC.v1", lCapt, "Pan LR Reversed", CStr(CInt(SPNConfig(1).Reversed)))
        SaveSetting("SketchNC.v1", lCapt, "Pan UD Axis", CStr(SPNConfig(2).Axis))
        SaveSetting("SketchNC.v1", lCapt, "Pan UD Speed", CStr(SPNConfig(2).Speed))
        SaveSetting("SketchNC.v1", lCapt, "Pan UD Reversed", CStr(CInt(SPNConfig(2).Reversed)))
        SaveSetting("SketchNC.v1", lCapt, "Spin Axis", CStr(SPNConfig(3).Axis))
        SaveSetting("SketchNC.v1", lCapt, "Spin Speed", CStr(SPNConfig(3).Speed))
        SaveSetting("SketchNC.v1", lCapt, "Spin Reversed", CStr(CInt(SPNConfig(3).Reversed)))
        SaveSetting("SketchNC.v1", lCapt, "Tilt Axis", CStr(SPNConfig(4).Axis))
        SaveSetting("SketchNC.v1", lCapt, "Tilt Speed", CStr(SPNConfig(4).Speed))
        SaveSetting("SketchNC.v1", lCapt, "Tilt Reversed", CStr(CInt(SPNConfig(4).Reversed)))
        SaveSetting("SketchNC.v1", lCapt, "Zoom Axis", CStr(SPNConfig(5).Axis))
        SaveSetting("SketchNC.v1", lCapt, "Zoom Speed", CStr(SPNConfig(5).Speed))
        SaveSetting("SketchNC.v1", lCapt, "Zoom Reversed", CStr(CInt(SPNConfig(5).Reversed)))
#End Region

    End Sub
#End Region

End Module
