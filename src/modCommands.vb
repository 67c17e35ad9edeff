' Holds the state of the one interactive drawing command in progress and routes user input to that
' command's handlers. A command sets ActiveCommand and CMDActive. CMDClick, CMDOption and
' CMDMessage then pass canvas clicks, typed options and prompt refreshes to the matching
' CMD_*_Click, _Options and _SetCMDMessage routine, and each returns at once when no command is
' active. Handlers record picked points and entities in the 1-based PPoints and PObj arrays
' through SetPickPoint and SetPickObject, with NPoints and NObjs as the counts. TerminateCommand
' ends the command: it pushes an undo step when the drawing or layers changed, then resets the
' shared state. The AddEntity overloads append geometry either to gFile or to a caller's entity
' array.
Option Strict Off
Option Explicit On

Imports SketchNC.ModMain

Module modCommands
  ''' <summary>
  ''' Gate tested first by CMDClick, CMDOption and CMDMessage, so input that arrives while it is
  ''' False is dropped. TerminateCommand sets it back to False.
  ''' </summary>
  Public CMDActive As Boolean
  Public oCMDActive As Boolean
  ''' <summary>
  ''' Chooses the handler in all three dispatchers. TerminateCommand passes it to PushToUndoStack
  ''' before resetting it to CMD_NONE, so the undo entry records which command made the change.
  ''' </summary>
  Public ActiveCommand As cmdType
  Public LastCommand As String
  Public NPoints As Integer                       'Total number of Points selected in command
  ''' <summary>
  ''' Slot 0 is never written by SetPickPoint. Writing slot 1 through SetPickPoint throws away all
  ''' earlier points.
  ''' </summary>
  Public PPoints() As dPoint                      'Points selected in command
  '                                               Usage: PPoints(1) = FirstPoint, PPoints(2) = 2nd, etc.
  Public NObjs As Integer                         'Total number of Objects Selected in command
  ''' <summary>
  ''' Filled by SetPickObject and CheckSelection with entity indexes into gFile. Slot 0 is left
  ''' unused, matching PPoints.
  ''' </summary>
  Public PObj() As Integer                        'Objects selected in command
  '                                               Useage: PObj(1) = FirstObject, PObj(2) = 2nd, etc.
  Public CMDLength As Integer                     'Length of cmd String  'last added for cursor positioning
  Public HLPoint As dPoint 'point to highlight
  Public HLIndex As Integer 'Entity number corresponding t0 HLPoint
  Public cP As dPoint
  'chain start (sketch/profile command)
  Public SketchLastPt As dPoint
  Public ExtendingEnd As Boolean
  'arc fit (sketch command, using shift key)
  Public CMDArc3Pt_R As String
  Public CMDFillet_R As Double
  Public CMDChamfer_L As Double
  'draw line constrain angle (sketch command)
  Public LineConstrainAngle As Boolean
  Public LineConstrainedAngle As Double
  Public LineConstrainLength As Boolean
  Public LineConstrainedLength As Double
  'leader arrow as profile
  Public LeaderArrowAutoSize As Boolean
  ''' <summary>
  ''' TerminateCommand shrinks both arrays to a single slot 0 when a command ends, so a command that
  ''' uses them must rebuild them each time.
  ''' </summary>
  Public prFile1() As GeometryEntity
  Public prFile2() As GeometryEntity
  'drawing text along profile curve
  Public strDrawText As String
  Public bDrawTextAlongProfile As Boolean
  Public strDrawTTFTExt As String
  Public bDrawTTFTextAlongProfile As Boolean

  ''' <summary>
  ''' Every member has a fixed number. CommandTypeString turns members into display text. Members
  ''' that have no case in the dispatchers do nothing on click, option or message, among them
  ''' CMD_INSERT_DRAWING, CMD_ARC_FIT, CMD_CUT, CMD_DELETE, CMD_PASTE, the CMD_CLEANUP group,
  ''' CMD_BREAK, CMD_BREAK_ARCS, CMD_GROUP, CMD_UNGROUP, CMD_SHOW_SEQUENCE and the CMD_LAYER group.
  ''' </summary>
  Public Enum cmdType
    CMD_NONE = 0
    CMD_TEST = 1                                     ' Test command (added in development)
    CMD_INSERT_DRAWING = 2
    CMD_POINT = 3
    CMD_POINT_AT_CENTER = 4
    CMD_POINT_AT_END = 5
    CMD_POINTS_ON_ENTITY = 6
    CMD_LINE = 7
    CMD_LINE_PERP = 8
    CMD_LINE_TAN = 9
    CMD_LINE_BISECTOR = 10
    CMD_LINE_THROUGH_POINTS = 11
    CMD_RECTANGLE = 12
    CMD_RECTANGLE_3PT = 13
    CMD_RECTANGLE_FROM_CENTER = 14
    CMD_RECTANGLE_FROM_END = 15
    CMD_BOUNDING_RECTANGLE = 16
    CMD_POLYGON = 17
    CMD_LINEAR_SLOT = 18
    CMD_CIRCULAR_SLOT = 19
    CMD_LEADER_ARROW = 20
    CMD_DIMENSION_HORIZONTAL = 21
    CMD_DIMENSION_VERTICAL = 22
    CMD_DIMENSION_PARALLEL = 23
    CMD_DIMENSION_RADIUS = 24
    CMD_DIMENSION_DIAMETER = 25
    CMD_DIMENSION_ANGLE = 26
    CMD_CIRCLE = 27
    CMD_CIRCLE_DIAMETER = 28
    CMD_CIRCLE_3PT = 29
    CMD_CIRCLE_TANTAN_RADIUS = 30
    CMD_CIRCLE_TAN3 = 31
    CMD_CIRCLE_FIT = 32
    CMD_ELLIPSE = 33
    CMD_ELLIPSE_FROM_CORNER = 34
    CMD_ARCCW = 35
    CMD_ARCCW_3PT = 36
    CMD_ARCCCW = 37
    CMD_ARCCCW_3PT = 38
    CMD_SPLINE = 39
    CMD_SKETCH = 40
    CMD_ARC_FIT = 41
    CMD_POCKET = 42
    CMD_VCARVE = 43
    CMD_TEXT = 44
    CMD_PROFILE_RASTERIZE = 45
    CMD_CUT = 46
    CMD_DELETE = 47
    CMD_PASTE = 48
    CMD_CLEANUP = 49
    CMD_CLEANUP_HEAL_GAPS = 50
    CMD_CLEANUP_JOIN_COLINEAR = 51
    CMD_CLEANUP_REMOVE_ZERO_LENGTH = 52
    CMD_CLEANUP_REMOVE_DUPLICATES = 53
    CMD_CLEANUP_CHAIN = 54
    CMD_CHAIN_START = 55
    CMD_SELECT_CHAIN = 56
    CMD_REVERSE_CHAIN = 57
    CMD_UNIFY_CHAIN_DIR = 58
    CMD_SELECT_BY_COLOR = 59
    CMD_SELECT_INSIDE_PROFILE = 60
    CMD_SELECT_INTERSECTING = 61
    CMD_SELECT_WORK_ZERO = 62
    CMD_SHOW_SEQUENCE = 63
    CMD_BREAK = 64
    CMD_BREAK_ARCS = 65
    CMD_SPLIT = 66
    CMD_SPLIT_GEOMETRY = 67
    CMD_JOIN = 68
    CMD_JOIN_PROFILES = 69
    CMD_CREATE_DOGBONE = 70
    CMD_EXTEND = 71
    CMD_TRIM = 72
    CMD_OFFSET = 73
    CMD_SHEAR = 74
    CMD_MOVE_POINT = 75
    CMD_FILLET = 76
    CMD_CHAMFER = 77
    CMD_ADJUST_RADIUS = 78
    CMD_GROUP = 79
    CMD_UNGROUP = 80
    CMD_SHIFT = 81
    CMD_ROTATE = 82
    CMD_MIRROR = 83
    CMD_SCALE = 84
    CMD_COPY = 85
    CMD_MEASURE = 86
    CMD_MEASURE_ANGLE = 87
    CMD_LAYER_NEW = 88
    CMD_LAYER_DELETE = 89
    CMD_LAYER_MOVE = 90
    CMD_LAYER_RENAME = 91
    CMD_LAYER_COPY = 92
    CMD_LAYER_MODIFY = 93
  End Enum

  ''' <summary>
  ''' Sends one canvas click to the active command's click handler, passing the coordinates, the
  ''' Shift key state and the NoSnap flag through unchanged. Each handler decides for itself what
  ''' the click means at its current step, usually by reading NPoints or NObjs. A value of
  ''' ActiveCommand that has no case falls out of the Select and the click is ignored.
  ''' </summary>
  Public Sub CMDClick(ByVal X As Single, ByVal Y As Single, ByVal Shift As Integer, ByVal NoSnap As Boolean)
    If Not CMDActive Then Exit Sub     'must be a command active
    Select Case ActiveCommand
      Case cmdType.CMD_POINT : CMD_Point_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_POINT_AT_CENTER : CMD_PointAtCenter_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_POINT_AT_END : CMD_PointAtEnd_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_POINTS_ON_ENTITY : CMD_PointsOnEntity_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINE : CMD_Line_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINE_PERP : CMD_Line_Perp_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINE_TAN : CMD_Line_Tangent_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINE_BISECTOR : CMD_Line_Bisector_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINE_THROUGH_POINTS : CMD_Line_ThroughPoints_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_POLYGON : CMD_Polygon_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LINEAR_SLOT : CMD_StraightSlot_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCULAR_SLOT : CMD_CircularSlot_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_LEADER_ARROW : CMD_LeaderArrow_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_HORIZONTAL : CMD_Dimension_Horizontal_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_VERTICAL : CMD_Dimension_Vertical_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_PARALLEL : CMD_Dimension_Parallel_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_RADIUS : CMD_Dimension_Radius_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_DIAMETER : CMD_Dimension_Diameter_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_DIMENSION_ANGLE : CMD_Dimension_Angle_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_RECTANGLE : CMD_Rectangle_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_RECTANGLE_3PT : CMD_Rectangle3Pt_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_RECTANGLE_FROM_CENTER : CMD_RectangleFromCenter_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_RECTANGLE_FROM_END : CMD_RectangleFromEnd_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_BOUNDING_RECTANGLE : CMD_Rectangle_Bounding_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE : CMD_Circle_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE_DIAMETER : CMD_CircleDiameter_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE_3PT : CMD_Circle3Pt_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE_TANTAN_RADIUS : CMD_CircleTanTanRadius_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE_TAN3 : CMD_CircleTan3_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CIRCLE_FIT : CMD_CircleFit_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_ELLIPSE : CMD_Ellipse_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_ELLIPSE_FROM_CORNER : CMD_EllipseFromCorner_Click(X, Y, Shift, NoSnap)


      ' Clockwise and counter-clockwise arcs share one handler and receive identical arguments.
      ' Any difference in direction therefore has to come from ActiveCommand, read inside the
      ' handler.
      Case cmdType.CMD_ARCCW, cmdType.CMD_ARCCCW : CMD_Arc_Click(X, Y, Shift, NoSnap)
      ' The 3-point arc variants share one handler in the same way as the two-point arcs.
      Case cmdType.CMD_ARCCW_3PT, cmdType.CMD_ARCCCW_3PT : CMD_Arc3Pt_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SPLINE : CMD_Spline_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SKETCH : CMD_Sketch_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_POCKET : CMD_Pocket_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_VCARVE : CMD_VCarve_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_TEXT : CMD_Text_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_JOIN : CMD_Join_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_JOIN_PROFILES : CMD_JoinProfiles_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CREATE_DOGBONE : CMD_CreateDogbone_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_FILLET : CMD_Fillet_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CHAMFER : CMD_Chamfer_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_EXTEND : CMD_Extend_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_TRIM : CMD_Trim_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_OFFSET : CMD_Offset_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SHIFT : CMD_Shift_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SHEAR : CMD_Shear_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_ROTATE : CMD_Rotate_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_MIRROR : CMD_Mirror_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SCALE : CMD_Scale_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SPLIT : CMD_Split_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SPLIT_GEOMETRY : CMD_SplitGeometry_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_COPY : CMD_Copy_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_ADJUST_RADIUS : CMD_AdjustRadius_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_MOVE_POINT : CMD_Move_Point_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_REVERSE_CHAIN : CMD_Reverse_Chain_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_UNIFY_CHAIN_DIR : CMD_Unify_Chain_Directions_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SELECT_CHAIN : CMD_Select_Chain_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SELECT_BY_COLOR : CMD_Select_By_Color_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SELECT_INTERSECTING : CMD_Select_Intersecting_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_CHAIN_START : CMD_Chain_Start_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_MEASURE : CMD_Measure_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_MEASURE_ANGLE : CMD_MeasureAngle_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SELECT_INSIDE_PROFILE : CMD_Select_Inside_Profile_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_SELECT_WORK_ZERO : CMD_SelectWorkZero_Click(X, Y, Shift, NoSnap)
      Case cmdType.CMD_PROFILE_RASTERIZE : CMD_Profile_Rasterize_Click(X, Y, Shift, NoSnap)
    End Select
  End Sub

  ''' <summary>
  ''' Passes typed command text to the active command's options handler. It covers the same set of
  ''' commands as CMDClick, so a command that reacts to clicks can also take typed input. The text
  ''' is forwarded exactly as received, and each handler does its own parsing.
  ''' </summary>
  Public Sub CMDOption(ByVal cmdStr As String)
    If Not CMDActive Then Exit Sub     'must be a command active
    Select Case ActiveCommand
      Case cmdType.CMD_POINT : CMD_Point_Options(cmdStr)
      Case cmdType.CMD_POINT_AT_CENTER : CMD_PointAtCenter_Options(cmdStr)
      Case cmdType.CMD_POINT_AT_END : CMD_PointAtEnd_Options(cmdStr)
      Case cmdType.CMD_POINTS_ON_ENTITY : CMD_PointsOnEntity_Options(cmdStr)
      Case cmdType.CMD_LINE : CMD_Line_Options(cmdStr)
      Case cmdType.CMD_LINE_PERP : CMD_Line_Perp_Options(cmdStr)
      Case cmdType.CMD_LINE_TAN : CMD_Line_Tangent_Options(cmdStr)
      Case cmdType.CMD_LINE_BISECTOR : CMD_Line_Bisector_Options(cmdStr)
      Case cmdType.CMD_LINE_THROUGH_POINTS : CMD_Line_ThroughPoints_Options(cmdStr)
      Case cmdType.CMD_POLYGON : CMD_Polygon_Options(cmdStr)
      Case cmdType.CMD_LINEAR_SLOT : CMD_StraightSlot_Options(cmdStr)
      Case cmdType.CMD_CIRCULAR_SLOT : CMD_CircularSlot_Options(cmdStr)
      Case cmdType.CMD_LEADER_ARROW : CMD_LeaderArrow_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_HORIZONTAL : CMD_Dimension_Horizontal_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_VERTICAL : CMD_Dimension_Vertical_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_PARALLEL : CMD_Dimension_Parallel_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_RADIUS : CMD_Dimension_Radius_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_DIAMETER : CMD_Dimension_Diameter_Options(cmdStr)
      Case cmdType.CMD_DIMENSION_ANGLE : CMD_Dimension_Angle_Options(cmdStr)
      Case cmdType.CMD_RECTANGLE : CMD_Rectangle_Options(cmdStr)
      Case cmdType.CMD_RECTANGLE_3PT : CMD_Rectangle3Pt_Options(cmdStr)
      Case cmdType.CMD_RECTANGLE_FROM_CENTER : CMD_RectangleFromCenter_Options(cmdStr)
      Case cmdType.CMD_RECTANGLE_FROM_END : CMD_RectangleFromEnd_Options(cmdStr)
      Case cmdType.CMD_BOUNDING_RECTANGLE : CMD_Rectangle_Bounding_Options(cmdStr)
      Case cmdType.CMD_CIRCLE : CMD_Circle_Options(cmdStr)
      Case cmdType.CMD_CIRCLE_DIAMETER : CMD_CircleDiameter_Options(cmdStr)
      Case cmdType.CMD_CIRCLE_3PT : CMD_Circle3Pt_Options(cmdStr)
      Case cmdType.CMD_CIRCLE_TANTAN_RADIUS : CMD_CircleTanTanRadius_Options(cmdStr)
      Case cmdType.CMD_CIRCLE_TAN3 : CMD_CircleTan3_Options(cmdStr)
      Case cmdType.CMD_CIRCLE_FIT : CMD_CircleFit_Options(cmdStr)
      Case cmdType.CMD_ELLIPSE : CMD_Ellipse_Options(cmdStr)
      Case cmdType.CMD_ELLIPSE_FROM_CORNER : CMD_EllipseFromCorner_Options(cmdStr)
      ' Both arc directions share one options routine, as they do in CMDClick.
      Case cmdType.CMD_ARCCW, cmdType.CMD_ARCCCW : CMD_Arc_Options(cmdStr)
      Case cmdType.CMD_ARCCW_3PT, cmdType.CMD_ARCCCW_3PT : CMD_Arc3Pt_Options(cmdStr)
      Case cmdType.CMD_SPLINE : CMD_Spline_Options(cmdStr)
      Case cmdType.CMD_SKETCH : CMD_Sketch_Options(cmdStr)
      Case cmdType.CMD_POCKET : CMD_Pocket_Options(cmdStr)
      Case cmdType.CMD_VCARVE : CMD_VCarve_Options(cmdStr)
      Case cmdType.CMD_TEXT : CMD_Text_Options(cmdStr)
      Case cmdType.CMD_JOIN : CMD_Join_Options(cmdStr)
      Case cmdType.CMD_JOIN_PROFILES : CMD_JoinProfiles_Options(cmdStr)
      Case cmdType.CMD_CREATE_DOGBONE : CMD_CreateDogbone_Options(cmdStr)
      Case cmdType.CMD_FILLET : CMD_Fillet_Options(cmdStr)
      Case cmdType.CMD_CHAMFER : CMD_Chamfer_Options(cmdStr)
      Case cmdType.CMD_EXTEND : CMD_Extend_Options(cmdStr)
      Case cmdType.CMD_TRIM : CMD_Trim_Options(cmdStr)
      Case cmdType.CMD_OFFSET : CMD_Offset_Options(cmdStr)
      Case cmdType.CMD_SHIFT : CMD_Shift_Options(cmdStr)
      Case cmdType.CMD_SHEAR : CMD_Shear_Options(cmdStr)
      Case cmdType.CMD_ROTATE : CMD_Rotate_Options(cmdStr)
      Case cmdType.CMD_MIRROR : CMD_Mirror_Options(cmdStr)
      Case cmdType.CMD_SCALE : CMD_Scale_Options(cmdStr)
      Case cmdType.CMD_SPLIT : CMD_Split_Options(cmdStr)
      Case cmdType.CMD_SPLIT_GEOMETRY : CMD_SplitGeometry_Options(cmdStr)
      Case cmdType.CMD_COPY : CMD_Copy_Options(cmdStr)
      Case cmdType.CMD_ADJUST_RADIUS : CMD_AdjustRadius_Options(cmdStr)
      Case cmdType.CMD_MOVE_POINT : CMD_Move_Point_Options(cmdStr)
      Case cmdType.CMD_REVERSE_CHAIN : CMD_Reverse_Chain_Options(cmdStr)
      Case cmdType.CMD_UNIFY_CHAIN_DIR : CMD_Unify_Chain_Directions_Options(cmdStr)
      Case cmdType.CMD_SELECT_CHAIN : CMD_Select_Chain_Options(cmdStr)
      Case cmdType.CMD_SELECT_BY_COLOR : CMD_Select_By_Color_Options(cmdStr)
      Case cmdType.CMD_CHAIN_START : CMD_Chain_Start_Options(cmdStr)
      Case cmdType.CMD_MEASURE : CMD_Measure_Options(cmdStr)
      Case cmdType.CMD_MEASURE_ANGLE : CMD_MeasureAngle_Options(cmdStr)
      Case cmdType.CMD_SELECT_INSIDE_PROFILE : CMD_Select_Inside_Profile_Options(cmdStr)
      Case cmdType.CMD_SELECT_INTERSECTING : CMD_Select_Intersecting_Options(cmdStr)
      Case cmdType.CMD_SELECT_WORK_ZERO : CMD_SelectWorkZero_Options(cmdStr)
      Case cmdType.CMD_PROFILE_RASTERIZE : CMD_Profile_Rasterize_Options(cmdStr)
    End Select
  End Sub

  ''' <summary>
  ''' Asks the active command to refresh its prompt. Calling it after any change to NPoints or NObjs
  ''' keeps the prompt matched to the step the command has reached.
  ''' </summary>
  Public Sub CMDMessage()
    If Not CMDActive Then Exit Sub     'must be a command active
    Select Case ActiveCommand
      Case cmdType.CMD_POINT : CMD_Point_SetCMDMessage()
      Case cmdType.CMD_POINT_AT_CENTER : CMD_PointAtCenter_SetCMDMessage()
      Case cmdType.CMD_POINT_AT_END : CMD_PointAtEnd_SetCMDMessage()
      Case cmdType.CMD_POINTS_ON_ENTITY : CMD_PointsOnEntity_SetCMDMessage()
      Case cmdType.CMD_LINE : CMD_Line_SetCMDMessage()
      Case cmdType.CMD_LINE_PERP : CMD_Line_Perp_SetCMDMessage()
      Case cmdType.CMD_LINE_TAN : CMD_Line_Tangent_SetCMDMessage()
      Case cmdType.CMD_LINE_BISECTOR : CMD_Line_Bisector_SetCMDMessage()
      Case cmdType.CMD_LINE_THROUGH_POINTS : CMD_Line_ThroughPoints_SetCMDMessage()
      ' Only the polygon prompt routine takes an argument. The dispatcher always passes 0 here.
      Case cmdType.CMD_POLYGON : CMD_Polygon_SetCMDMessage(0)
      Case cmdType.CMD_LINEAR_SLOT : CMD_StraightSlot_SetCMDMessage()
      Case cmdType.CMD_CIRCULAR_SLOT : CMD_CircularSlot_SetCMDMessage()
      Case cmdType.CMD_LEADER_ARROW : CMD_LeaderArrow_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_HORIZONTAL : CMD_Dimension_Horizontal_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_VERTICAL : CMD_Dimension_Vertical_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_PARALLEL : CMD_Dimension_Parallel_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_RADIUS : CMD_Dimension_Radius_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_DIAMETER : CMD_Dimension_Diameter_SetCMDMessage()
      Case cmdType.CMD_DIMENSION_ANGLE : CMD_Dimension_Angle_SetCMDMessage()
      Case cmdType.CMD_RECTANGLE : CMD_Rectangle_SetCMDMessage()
      Case cmdType.CMD_RECTANGLE_3PT : CMD_Rectangle3Pt_SetCMDMessage()
      Case cmdType.CMD_RECTANGLE_FROM_CENTER : CMD_RectangleFromCenter_SetCMDMessage()
      Case cmdType.CMD_RECTANGLE_FROM_END : CMD_RectangleFromEnd_SetCMDMessage()
      Case cmdType.CMD_BOUNDING_RECTANGLE : CMD_Rectangle_Bounding_SetCMDMessage()
      Case cmdType.CMD_CIRCLE : CMD_Circle_SetCMDMessage()
      Case cmdType.CMD_CIRCLE_DIAMETER : CMD_CircleDiameter_SetCMDMessage()
      Case cmdType.CMD_CIRCLE_3PT : CMD_Circle3Pt_SetCMDMessage()
      Case cmdType.CMD_CIRCLE_TANTAN_RADIUS : CMD_CircleTanTanRadius_SetCMDMessage()
      Case cmdType.CMD_CIRCLE_TAN3 : CMD_CircleTan3_SetCMDMessage()
      Case cmdType.CMD_CIRCLE_FIT : CMD_CircleFit_SetCMDMessage()
      Case cmdType.CMD_ELLIPSE : CMD_Ellipse_SetCMDMessage()
      Case cmdType.CMD_ELLIPSE_FROM_CORNER : CMD_EllipseFromCorner_SetCMDMessage()
      ' Both arc directions share one prompt routine, as they do in CMDClick and CMDOption.
      Case cmdType.CMD_ARCCW, cmdType.CMD_ARCCCW : CMD_Arc_SetCMDMessage()
      Case cmdType.CMD_ARCCW_3PT, cmdType.CMD_ARCCCW_3PT : CMD_Arc3Pt_SetCMDMessage()
      Case cmdType.CMD_SPLINE : CMD_Spline_SetCMDMessage()
      Case cmdType.CMD_SKETCH : CMD_Sketch_SetCMDMessage()
      Case cmdType.CMD_POCKET : CMD_Pocket_SetCMDMessage()
      Case cmdType.CMD_VCARVE : CMD_VCarve_SetCMDMessage()
      Case cmdType.CMD_TEXT : CMD_Text_SetCMDMessage()
      Case cmdType.CMD_JOIN : CMD_Join_SetCMDMessage()
      Case cmdType.CMD_JOIN_PROFILES : CMD_JoinProfiles_SetCMDMessage()
      Case cmdType.CMD_CREATE_DOGBONE : CMD_CreateDogbone_SetCMDMessage()
      Case cmdType.CMD_FILLET : CMD_Fillet_SetCMDMessage()
      Case cmdType.CMD_CHAMFER : CMD_Chamfer_SetCMDMessage()
      Case cmdType.CMD_EXTEND : CMD_Extend_SetCMDMessage()
      Case cmdType.CMD_TRIM : CMD_Trim_SetCMDMessage()
      Case cmdType.CMD_OFFSET : CMD_Offset_SetCMDMessage()
      Case cmdType.CMD_SHIFT : CMD_Shift_SetCMDMessage()
      Case cmdType.CMD_SHEAR : CMD_Shear_SetCMDMessage()
      Case cmdType.CMD_ROTATE : CMD_Rotate_SetCMDMessage()
      Case cmdType.CMD_MIRROR : CMD_Mirror_SetCMDMessage()
      Case cmdType.CMD_SCALE : CMD_Scale_SetCMDMessage()
      Case cmdType.CMD_SPLIT : CMD_Split_SetCMDMessage()
      Case cmdType.CMD_SPLIT_GEOMETRY : CMD_SplitGeometry_SetCMDMessage()
      Case cmdType.CMD_COPY : CMD_Copy_SetCMDMessage()
      Case cmdType.CMD_ADJUST_RADIUS : CMD_AdjustRadius_SetCMDMessage()
      Case cmdType.CMD_MOVE_POINT : CMD_Move_Point_SetCMDMessage()
      Case cmdType.CMD_REVERSE_CHAIN : CMD_Reverse_Chain_SetCMDMessage()
      Case cmdType.CMD_UNIFY_CHAIN_DIR : CMD_Unify_Chain_Directions_SetCMDMessage()
      Case cmdType.CMD_SELECT_CHAIN : CMD_Select_Chain_SetCMDMessage()
      Case cmdType.CMD_SELECT_BY_COLOR : CMD_Select_By_Color_SetCMDMessage()
      Case cmdType.CMD_CHAIN_START : CMD_Chain_Start_SetCMDMessage()
      Case cmdType.CMD_MEASURE : CMD_Measure_SetCMDMessage()
      Case cmdType.CMD_MEASURE_ANGLE : CMD_MeasureAngle_SetCMDMessage()
      Case cmdType.CMD_SELECT_INSIDE_PROFILE : CMD_Select_Inside_Profile_SetCMDMessage()
      Case cmdType.CMD_SELECT_INTERSECTING : CMD_Select_Intersecting_SetCMDMessage()
      Case cmdType.CMD_SELECT_WORK_ZERO : CMD_SelectWorkZero_SetCMDMessage()
      Case cmdType.CMD_PROFILE_RASTERIZE : CMD_Profile_Rasterize_SetCMDMessage()
    End Select
  End Sub

  ''' <summary>
  ''' Maps a command member to its display text. outStr starts as an empty string, so any member
  ''' without a case returns "". Besides CMD_NONE, this is true of CMD_UNIFY_CHAIN_DIR and
  ''' CMD_SHOW_SEQUENCE, which have no case here. Several labels differ from the member names.
  ''' CMD_SHIFT gives "Move", CMD_JOIN_PROFILES gives "Boolean Chains" and CMD_PROFILE_RASTERIZE
  ''' gives "Raster Fill".
  ''' </summary>
  Public Function CommandTypeString(ByVal op As modCommands.cmdType) As String
    Dim outStr As String = ""
    Select Case op
      Case modCommands.cmdType.CMD_NONE : outStr = ""
      Case modCommands.cmdType.CMD_TEST : outStr = "Test Command"
      Case modCommands.cmdType.CMD_INSERT_DRAWING : outStr = "Insert Drawing"
      Case modCommands.cmdType.CMD_POINT : outStr = "Point"
      Case modCommands.cmdType.CMD_POINT_AT_CENTER : outStr = "Point at Center"
      Case modCommands.cmdType.CMD_POINT_AT_END : outStr = "Point at End"
      Case modCommands.cmdType.CMD_POINTS_ON_ENTITY : outStr = "Points on Entity"
      Case modCommands.cmdType.CMD_LINE : outStr = "Line"
      Case modCommands.cmdType.CMD_LINE_PERP : outStr = "Line Perpendicular"
      Case modCommands.cmdType.CMD_LINE_TAN : outStr = "Line Tangent"
      Case modCommands.cmdType.CMD_LINE_BISECTOR : outStr = "Bisector Line"
      Case modCommands.cmdType.CMD_LINE_THROUGH_POINTS : outStr = "Line Through Points"
      Case modCommands.cmdType.CMD_RECTANGLE : outStr = "Rectangle"
      Case modCommands.cmdType.CMD_RECTANGLE_3PT : outStr = "Rectangle 3 Point"
      Case modCommands.cmdType.CMD_RECTANGLE_FROM_CENTER : outStr = "Rectangle from Center"
      Case modCommands.cmdType.CMD_RECTANGLE_FROM_END : outStr = "Rectangle from End"
      Case modCommands.cmdType.CMD_BOUNDING_RECTANGLE : outStr = "Bounding Rectangle"
      Case modCommands.cmdType.CMD_POLYGON : outStr = "Polygon"
      Case modCommands.cmdType.CMD_LINEAR_SLOT : outStr = "Straight Slot"
      Case modCommands.cmdType.CMD_CIRCULAR_SLOT : outStr = "Circular Slot"
      Case modCommands.cmdType.CMD_LEADER_ARROW : outStr = "Leader Arrow"
      Case modCommands.cmdType.CMD_DIMENSION_HORIZONTAL : outStr = "Horizontal Dimension"
      Case modCommands.cmdType.CMD_DIMENSION_VERTICAL : outStr = "Vertical Dimension"
      Case modCommands.cmdType.CMD_DIMENSION_PARALLEL : outStr = "Parallel Dimension"
      Case modCommands.cmdType.CMD_DIMENSION_RADIUS : outStr = "Radius Dimension"
      Case modCommands.cmdType.CMD_DIMENSION_DIAMETER : outStr = "Diameter Dimension"
      Case modCommands.cmdType.CMD_DIMENSION_ANGLE : outStr = "Angle Dimension"
      Case modCommands.cmdType.CMD_CIRCLE : outStr = "Circle"
      Case modCommands.cmdType.CMD_CIRCLE_DIAMETER : outStr = "Circle from Diameter"
      Case modCommands.cmdType.CMD_CIRCLE_3PT : outStr = "Circle 3 Point"
      Case modCommands.cmdType.CMD_CIRCLE_FIT : outStr = "Circle Fit Inside Profile"
      Case modCommands.cmdType.CMD_CIRCLE_TANTAN_RADIUS : outStr = "Circle Tangent, Tangent, Radius"
      Case modCommands.cmdType.CMD_CIRCLE_TAN3 : outStr = "Circle Tangent to 3 Entities"
      Case modCommands.cmdType.CMD_ELLIPSE : outStr = "Ellipse from Center"
      Case modCommands.cmdType.CMD_ELLIPSE_FROM_CORNER : outStr = "Ellipse from Corner"
      Case modCommands.cmdType.CMD_ARCCW : outStr = "Arc CW"
      Case modCommands.cmdType.CMD_ARCCW_3PT : outStr = "Arc CW 3 Point"
      Case modCommands.cmdType.CMD_ARCCCW : outStr = "Arc CCW"
      Case modCommands.cmdType.CMD_ARCCCW_3PT : outStr = "Arc CCW 3 Point"
      Case modCommands.cmdType.CMD_SPLINE : outStr = "Spline"
      Case modCommands.cmdType.CMD_SKETCH : outStr = "Sketch"
      Case modCommands.cmdType.CMD_ARC_FIT : outStr = "Arc Fit"
      Case modCommands.cmdType.CMD_POCKET : outStr = "Pocket"
      Case modCommands.cmdType.CMD_VCARVE : outStr = "V-Carve"
      Case modCommands.cmdType.CMD_TEXT : outStr = "Text"
      Case modCommands.cmdType.CMD_PROFILE_RASTERIZE : outStr = "Raster Fill"
      Case modCommands.cmdType.CMD_CUT : outStr = "Cut"
      Case modCommands.cmdType.CMD_DELETE : outStr = "Delete"
      Case modCommands.cmdType.CMD_PASTE : outStr = "Paste"
      Case modCommands.cmdType.CMD_CLEANUP : outStr = "Cleanup"
      Case modCommands.cmdType.CMD_CLEANUP_HEAL_GAPS : outStr = "Heal Gaps"
      Case modCommands.cmdType.CMD_CLEANUP_JOIN_COLINEAR : outStr = "Join Colinear Entities"
      Case modCommands.cmdType.CMD_CLEANUP_REMOVE_ZERO_LENGTH : outStr = "Remove Zero Length Entities"
      Case modCommands.cmdType.CMD_CLEANUP_REMOVE_DUPLICATES : outStr = "Remove Duplicate Entities"
      Case modCommands.cmdType.CMD_CLEANUP_CHAIN : outStr = "Chain Drawing"
      Case modCommands.cmdType.CMD_CHAIN_START : outStr = "Move Chain Start"
      Case modCommands.cmdType.CMD_SELECT_CHAIN : outStr = "Select Chain"
      Case modCommands.cmdType.CMD_REVERSE_CHAIN : outStr = "Reverse Chain"
      Case modCommands.cmdType.CMD_SELECT_BY_COLOR : outStr = "Select by Color"
      Case modCommands.cmdType.CMD_SELECT_INSIDE_PROFILE : outStr = "Select Inside Profile"
      Case modCommands.cmdType.CMD_SELECT_INTERSECTING : outStr = "Select Intersecting"
      Case modCommands.cmdType.CMD_SELECT_WORK_ZERO : outStr = "Select Work Zero"
      Case modCommands.cmdType.CMD_BREAK : outStr = "Break"
      Case modCommands.cmdType.CMD_BREAK_ARCS : outStr = "Break Arcs"
      Case modCommands.cmdType.CMD_SPLIT : outStr = "Split Entity"
      Case modCommands.cmdType.CMD_SPLIT_GEOMETRY : outStr = "Split Geometry"
      Case modCommands.cmdType.CMD_JOIN : outStr = "Join Entities"
      Case modCommands.cmdType.CMD_JOIN_PROFILES : outStr = "Boolean Chains"
      Case modCommands.cmdType.CMD_CREATE_DOGBONE : outStr = "Create interior dogbone"
      Case modCommands.cmdType.CMD_EXTEND : outStr = "Extend"
      Case modCommands.cmdType.CMD_TRIM : outStr = "Trim"
      Case modCommands.cmdType.CMD_OFFSET : outStr = "Offset"
      Case modCommands.cmdType.CMD_SHEAR : outStr = "Shear"
      Case modCommands.cmdType.CMD_MOVE_POINT : outStr = "Move Point"
      Case modCommands.cmdType.CMD_FILLET : outStr = "Fillet"
      Case modCommands.cmdType.CMD_CHAMFER : outStr = "Chamfer"
      Case modCommands.cmdType.CMD_ADJUST_RADIUS : outStr = "Adjust Radius"
      Case modCommands.cmdType.CMD_GROUP : outStr = "Group"
      Case modCommands.cmdType.CMD_UNGROUP : outStr = "Ungroup"
      Case modCommands.cmdType.CMD_SHIFT : outStr = "Move"
      Case modCommands.cmdType.CMD_ROTATE : outStr = "Rotate"
      Case modCommands.cmdType.CMD_MIRROR : outStr = "Mirror"
      Case modCommands.cmdType.CMD_SCALE : outStr = "Scale"
      Case modCommands.cmdType.CMD_MEASURE : outStr = "Measure Distance"
      Case modCommands.cmdType.CMD_MEASURE_ANGLE : outStr = "Measure Angle"
      Case modCommands.cmdType.CMD_COPY : outStr = "Copy"
      Case modCommands.cmdType.CMD_LAYER_NEW : outStr = "New Layer"
      Case modCommands.cmdType.CMD_LAYER_DELETE : outStr = "Delete Layer"
      Case modCommands.cmdType.CMD_LAYER_MOVE : outStr = "Move Layer"
      Case modCommands.cmdType.CMD_LAYER_RENAME : outStr = "Rename Layer"
      Case modCommands.cmdType.CMD_LAYER_COPY : outStr = "Copy Layer"
      Case modCommands.cmdType.CMD_LAYER_MODIFY : outStr = "Modify Layer Settings"
    End Select
    Return outStr
  End Function

  ''' <summary>
  ''' Redraws the command preview at the last known mouse pixel position. Code that changes command
  ''' state without a mouse event, such as a typed option, can call it to refresh the screen.
  ''' </summary>
  Public Sub UpdatePreview()
    DrawCommandPreview(MouseCurrentPixelX, MouseCurrentPixelY, 0, 0)
  End Sub

  ''' <summary>
  ''' Ends the active command. The order of steps matters: the undo push reads ActiveCommand, so it
  ''' has to run before ActiveCommand is reset. When NoUndo is True, changes still stay in the
  ''' drawing, but no undo step is recorded and the edit flag is left as it was.
  ''' </summary>
  Public Sub TerminateCommand(Optional ByVal NoUndo As Boolean = False)
    ' The main form is given empty command strings before any state is cleared.
    frmMain.SetCommand("", "")
    If IsFormLoaded(frmFontSelection) Then frmFontSelection.Close()
    If Not NoUndo Then
      ' An undo step is recorded only when the drawing or the layers actually changed. A command
      ' that is cancelled without editing anything adds nothing to the undo stack.
      If DrawingChanged() Or LayersChanged() Then
        PushToUndoStack(ActiveCommand)
        frmMain.SetEditFlag(True)
      End If
    End If
    ' Clearing ActiveCommand and CMDActive together makes the three dispatchers ignore input until
    ' a new command is started.
    ActiveCommand = cmdType.CMD_NONE
    CMDActive = False
    ' Resetting both counts means the next command starts with no picks. The PPoints and PObj
    ' arrays keep their old contents until SetPickPoint(1) or SetPickObject(1) re-dimensions them.
    NPoints = 0
    NObjs = 0
    frmMain.Form_Resize()
    ' Any drag still in progress is dropped, and the canvas cursor goes back to the default arrow.
    MouseDragging = False
    frmMain.Pic1.Cursor = Cursors.Default
    ' ReDim without Preserve releases the entities that the command held in these arrays.
    ReDim prFile1(0)
    ReDim prFile2(0)
  End Sub

  ''' <summary>
  ''' Appends one entity to gFile, one slot past its current upper bound. Example: when
  ''' UBound(gFile) is 5, Ent becomes 6 and the array is re-dimensioned to 0..6. gFile must already
  ''' exist, because UBound fails on an array that was never dimensioned. Each call reallocates and
  ''' copies the whole array.
  ''' </summary>
  Public Sub AddEntity(ByVal gObj As GeometryEntity)
    Dim Ent As Integer
    Ent = UBound(gFile) + 1
    ReDim Preserve gFile(Ent)
    gFile(Ent) = gObj
  End Sub

  ''' <summary>
  ''' Does the same append on a caller-supplied array. ByRef is required, because ReDim Preserve
  ''' builds a new array, and only a ByRef parameter hands that new array back to the caller.
  ''' </summary>
  Public Sub AddEntity(ByRef oFile() As GeometryEntity, ByVal gObj As GeometryEntity)
    Dim Ent As Integer
    Ent = UBound(oFile) + 1
    ReDim Preserve oFile(Ent)
    oFile(Ent) = gObj
  End Sub

  ''' <summary>
  ''' Appends in amortised steps. iIndex, not UBound, marks the last slot in use, and the array
  ''' grows by 100 spare slots at a time. Example: with iIndex 9 and UBound 9, iIndex becomes 10,
  ''' which exceeds 9, so the array is re-dimensioned to 0..110 and slot 10 is written. The next 100
  ''' calls need no resize. Callers must treat iIndex as the count, because slots above it hold
  ''' default values.
  ''' </summary>
  Public Sub AddEntity(ByRef iFile() As GeometryEntity, ByVal gObj As GeometryEntity, ByRef iIndex As Integer)
    'Adds a gObj to gfile() and increments iIndex
    'Increase size of gFile (if necessary)
    iIndex += 1
    If (iIndex > UBound(iFile)) Then
      ReDim Preserve iFile(iIndex + 100)
    End If
    iFile(iIndex) = gObj
  End Sub

  ''' <summary>
  ''' Builds a list of distinct points with a use count for each. A point already in the list only
  ''' has its iCount raised. A new point is appended with iCount 1 and the given Index. Example:
  ''' adding P, Q, P leaves rCnt 2, with P counted 2 and Q counted 1. rCnt is the true length, and
  ''' the array grows in steps of 100 just as in the third AddEntity overload.
  ''' </summary>
  Private Sub AddPointToArray(ByVal Index As Integer, ByVal iPt As dPoint, ByRef rCnt As Integer, ByRef rPts() As PointListStruct)
    'Add a point to rPnts() type array, and increments counter
    'Does not duplicate points already in the list
    'Checks to see if point is already in list
    Dim i As Integer
    ' The search runs over the first rCnt entries only, not the spare slots added by the 100-slot
    ' growth.
    For i = 1 To rCnt
      ' Equality is decided by dPoint's = operator, so how close two points must be to count as
      ' one depends on that operator.
      If rPts(i).thisPoint = iPt Then
        rPts(i).iCount += 1
        Exit Sub
      End If
    Next i
    'point is not currently in list
    rCnt += 1
    'Increase size of rPnts() array (if necessary)
    If (rCnt > UBound(rPts)) Then
      ReDim Preserve rPts(rCnt + 100)
    End If
    rPts(rCnt).thisPoint = iPt
    rPts(rCnt).iCount = 1
    ' sourceIndex keeps the Index of the first call that added this point. Later duplicates only
    ' raise the count and never overwrite it.
    rPts(rCnt).sourceIndex = Index
  End Sub

  ''' <summary>
  ''' Adds a Point entity to gFile, passing iPt for both point arguments and 0 in the group
  ''' position.
  ''' </summary>
  Public Sub MarkPoint(ByVal iPt As dPoint)
    'Add a "Point" type object at the specified location
    AddEntity(New GeometryEntity(entType.Point, iPt, iPt, New dPoint, 0, 0, -1L))
  End Sub

  ''' <summary>
  ''' Identical to the overload above, except that iGroupNumber is passed where that overload passes
  ''' 0.
  ''' </summary>
  Public Sub MarkPoint(ByVal iPt As dPoint, ByVal iGroupNumber As Integer)
    'Add a "Point" type object at the specified location
    AddEntity(New GeometryEntity(entType.Point, iPt, iPt, New dPoint, 0, iGroupNumber, -1L))
  End Sub

  ''' <summary>
  ''' Pre-loads the pick list only when exactly one entity is selected, leaving NObjs at 1 and
  ''' PObj(1) holding that entity. With zero or several selected, NObjs and PObj are left untouched,
  ''' so the caller must have reset them first, as TerminateCommand does.
  ''' </summary>
  Public Sub CheckSelection()
    'If any Entities are selected, set command var to it
    'Some commands will call this at start to save points
    If GetSelectionCount(gFile) = 1 Then
      NObjs = 1
      ReDim PObj(1)
      PObj(1) = GetNextSelectedEntity(1)
    End If
  End Sub

  ''' <summary>
  ''' Stores an entity index at position pickIndex and sets NObjs to pickIndex. Index 1 starts a new
  ''' list, because ReDim without Preserve drops earlier picks. Higher indexes keep earlier entries,
  ''' but the array is resized to exactly pickIndex. Example: after picks 1, 2 and 3, calling
  ''' SetPickObject(2, x) cuts the array to 0..2 and sets NObjs to 2, so pick 3 is lost. Skipping an
  ''' index, such as writing 1 and then 3, leaves slot 2 at 0.
  ''' </summary>
  Public Sub SetPickObject(ByVal pickIndex As Integer, ByVal tableIndex As Integer)
    'If possible, assign the object to the array index
    If pickIndex = 1 Then
      ReDim PObj(1)
      PObj(1) = tableIndex
    Else
      ReDim Preserve PObj(pickIndex)
      PObj(pickIndex) = tableIndex
    End If
    NObjs = pickIndex
  End Sub

  ''' <summary>
  ''' Works the same way as SetPickObject, but for PPoints and NPoints. pickIndex 1 restarts the
  ''' list, a higher index keeps earlier points and truncates anything above pickIndex, and NPoints
  ''' always ends equal to pickIndex. Example: picking points 1 and 2 and then calling
  ''' SetPickPoint(2, p) replaces the second point and keeps NPoints at 2.
  ''' </summary>
  Public Sub SetPickPoint(ByVal pickIndex As Integer, ByVal pickPoint As dPoint)
    'If possible, assign the point to the array index
    If pickIndex = 1 Then
      ReDim PPoints(1)
      PPoints(1) = pickPoint
    Else
      ReDim Preserve PPoints(pickIndex)
      PPoints(pickIndex) = pickPoint
    End If
    NPoints = pickIndex
  End Sub

End Module
