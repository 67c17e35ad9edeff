' Turns a menu or toolbar command name into the action that starts that command. The name is saved
' in uppercase to LastCommand and then matched against pairs of names, one prefixed MNU and one
' prefixed TB, that share one action. Most names call CMDCommandStart with a cmdType value and a
' True or False flag. The rest call a dedicated CMD routine or act at once. The polygon and
' Boolean-profile names first write a CurCFG field that the started command reads, so that write
' must stay ahead of the call.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Class frmMain
  Inherits System.Windows.Forms.Form

  '    StartCommand() - Set up a command
  Private Sub StartCommand(cmdName As String)
    ' Nothing is replaced with an empty string so the ToUpper calls below cannot fail on a null
    ' reference; an empty name then matches no case and only clears LastCommand.
    If (IsNothing(cmdName)) Then cmdName = ""
    ' LastCommand is written before the match, so a name that matches no case is still recorded;
    ' for example "tbDrawLine" is stored as "TBDRAWLINE".
    LastCommand = cmdName.ToUpper()
    ' Option Compare Text already makes these string matches case-insensitive, so the uppercase
    ' form only keeps the labels uniform. There is no Case Else, so an unknown name does nothing.
    Select Case cmdName.ToUpper()
      ' draw point commands
      Case "MNUDRAWPOINT", "TBDRAWPOINT" : CMDCommandStart(cmdType.CMD_POINT, False)
      Case "MNUDRAWPOINTATCENTER", "TBDRAWPOINTATCENTER" : CMDPointAtCenter()
      Case "MNUDRAWPOINTATEND", "TBDRAWPOINTATEND" : CMDPointAtEnd()
      Case "MNUDRAWPOINTSONLINEORARC", "TBDRAWPOINTSONLINEORARC" : CMDCommandStart(cmdType.CMD_POINTS_ON_ENTITY, False)
      ' Draw line commands
      Case "MNUDRAWLINE", "TBDRAWLINE" : CMDDrawLine()
      Case "MNUDRAWLINEPERPENDICULAR", "TBDRAWLINEPERPENDICULAR" : CMDCommandStart(cmdType.CMD_LINE_PERP, False)
      Case "MNUDRAWLINETANGENT", "TBDRAWLINETANGENT" : CMDCommandStart(cmdType.CMD_LINE_TAN, False)
      Case "MNUDRAWBISECTORLINE", "TBDRAWBISECTORLINE" : CMDCommandStart(cmdType.CMD_LINE_BISECTOR, False)
      Case "MNUDRAWLINEBESTFIT", "TBDRAWLINEBESTFIT" : CMDLineThroughPoints()
      ' Draw rectangle commands
      Case "MNUDRAWRECTANGLE", "TBDRAWRECTANGLE" : CMDCommandStart(cmdType.CMD_RECTANGLE, False)
      Case "MNUDRAWRECTANGLE3POINT", "TBDRAWRECTANGLE3POINT" : CMDCommandStart(cmdType.CMD_RECTANGLE_3PT, False)
      Case "MNUDRAWRECTANGLEFROMCENTER", "TBDRAWRECTANGLEFROMCENTER" : CMDCommandStart(cmdType.CMD_RECTANGLE_FROM_CENTER, False)
      Case "MNUDRAWRECTANGLEFROMEND", "TBDRAWRECTANGLEFROMEND" : CMDCommandStart(cmdType.CMD_RECTANGLE_FROM_END, False)
      Case "MNUDRAWBOUNDINGRECTANGLE", "TBDRAWBOUNDINGRECTANGLE" : CMDCommandStart(cmdType.CMD_BOUNDING_RECTANGLE, False)
      ' Draw polygon commands
      Case "MNUDRAWPOLYGON", "TBDRAWPOLYGON"
        ' The polygon side length is reset to 0.0 on each start, so a value left by an earlier
        ' polygon command is not carried into this one.
        CurCFG.PolygonSidesLength = 0.0#
        CMDCommandStart(cmdType.CMD_POLYGON, False)
      Case "MNUDRAWSTRAIGHTSLOT", "TBDRAWSTRAIGHTSLOT" : CMDStraightSlot()
      Case "MNUDRAWCIRCULARSLOT", "TBDRAWCIRCULARSLOT" : CMDCommandStart(cmdType.CMD_CIRCULAR_SLOT, False)
      Case "MNUDRAWLEADERARROW", "TBDRAWLEADERARROW" : CMDCommandStart(cmdType.CMD_LEADER_ARROW, False)
      Case "MNUDRAWDIMENSIONHORIZONTAL", "TBDRAWDIMENSIONHORIZONTAL" : CMDCommandStart(cmdType.CMD_DIMENSION_HORIZONTAL, False)
      Case "MNUDRAWDIMENSIONVERTICAL", "TBDRAWDIMENSIONVERTICAL" : CMDCommandStart(cmdType.CMD_DIMENSION_VERTICAL, False)
      Case "MNUDRAWDIMENSIONPARALLEL", "TBDRAWDIMENSIONPARALLEL" : CMDCommandStart(cmdType.CMD_DIMENSION_PARALLEL, False)
      Case "MNUDRAWDIMENSIONDIAMETER", "TBDRAWDIMENSIONDIAMETER" : CMDCommandStart(cmdType.CMD_DIMENSION_DIAMETER, False)
      Case "MNUDRAWDIMENSIONRADIUS", "TBDRAWDIMENSIONRADIUS" : CMDCommandStart(cmdType.CMD_DIMENSION_RADIUS, False)
      Case "MNUDRAWDIMENSIONANGLE", "TBDRAWDIMENSIONANGLE" : CMDCommandStart(cmdType.CMD_DIMENSION_ANGLE, False)
      ' Draw circle commands
      Case "MNUDRAWCIRCLE", "TBDRAWCIRCLE" : CMDCommandStart(cmdType.CMD_CIRCLE, False)
      Case "MNUDRAWCIRCLEFROMDIAMETER", "TBDRAWCIRCLEFROMDIAMETER" : CMDCommandStart(cmdType.CMD_CIRCLE_DIAMETER, False)
      Case "MNUDRAWCIRCLEFROM3POINTS", "TBDRAWCIRCLEFROM3POINTS" : CMDCommandStart(cmdType.CMD_CIRCLE_3PT, False)
      ' The second argument is True here, as for most of the Tools and selection commands below,
      ' while the other draw commands pass False.
      Case "MNUDRAWCIRCLETANGENTTOTWOENTITIES", "TBDRAWCIRCLETANGENTTOTWOENTITIES" : CMDCommandStart(cmdType.CMD_CIRCLE_TANTAN_RADIUS, True)
      ' The three-tangent and fit-inside-profile circles have only a menu name, so no toolbar
      ' button reaches them through this method.
      Case "MNUDRAWCIRCLETANGENTTOTHREEENTITIES" : CMDCommandStart(cmdType.CMD_CIRCLE_TAN3, True)
      Case "MNUDRAWCIRCLEFITINSIDEPROFILE" : CMDCommandStart(cmdType.CMD_CIRCLE_FIT, False)
      ' Draw Ellipse commands
      Case "MNUDRAWELLIPSEFROMCENTER", "TBDRAWELLIPSEFROMCENTER" : CMDCommandStart(cmdType.CMD_ELLIPSE, False)
      Case "MNUDRAWELLIPSEFROMCORNER", "TBDRAWELLIPSEFROMCORNER" : CMDCommandStart(cmdType.CMD_ELLIPSE_FROM_CORNER, False)
      ' Draw Arcs
      Case "MNUDRAWARCCW", "TBDRAWARCCW" : CMDCommandStart(cmdType.CMD_ARCCW, False)
      Case "MNUDRAWARCCWFROM3POINTS", "TBDRAWARCCWFROM3POINTS" : CMDCommandStart(cmdType.CMD_ARCCW_3PT, False)
      Case "MNUDRAWARCCCW", "TBDRAWARCCCW" : CMDCommandStart(cmdType.CMD_ARCCCW, False)
      Case "MNUDRAWARCCCWFROM3POINTS", "TBDRAWARCCCWFROM3POINTS" : CMDCommandStart(cmdType.CMD_ARCCCW_3PT, False)
      Case "MNUDRAWARCTHROUGHPOINTS", "TBDRAWARCTHROUGHPOINTS" : CMDArcFit()
      Case "MNUDRAWRASTERFILL", "TBDRAWRASTERFILL" : CMDCommandStart(cmdType.CMD_PROFILE_RASTERIZE, False)
      ' Draw compound shapes
      Case "MNUDRAWSKETCH", "TBDRAWSKETCH" : CMDCommandStart(cmdType.CMD_SKETCH, False)
      ' The toolbar name here does not follow its menu name ("TBDRAWPOCKET" against
      ' "MNUDRAWPOCKETTOOLPATH"), so renaming either control means editing this label to match.
      Case "MNUDRAWPOCKETTOOLPATH", "TBDRAWPOCKET" : CMDDrawPocket()
      Case "MNUDRAWVCARVETOOLPATH", "TBDRAWVCARVE" : CMDCommandStart(cmdType.CMD_VCARVE, False)
      Case "MNUDRAWTEXT", "TBDRAWTEXT" : CMDDrawText()
      ' Chain selected shapes
      Case "MNUTOOLSCHAINSELECTED"
        ChainSelected()
      ' Combine entities into a profile
      Case "MNUTOOLSJOINENTITIES", "TBTOOLSJOIN"
        CMDCommandStart(cmdType.CMD_JOIN, True)
      ' Create doggbones on corners
      Case "MNUTOOLSCREATEDOGBONE"
        CMDCommandStart(cmdType.CMD_CREATE_DOGBONE, True)
      Case "MNUTOOLSBOOLEANUNION", "TBTOOLSBOOLEANUNION"
        ' Union, intersection and difference all start the same CMD_JOIN_PROFILES command; the
        ' gBoolean value stored in CurCFG.ProfileBoolean just before the call is the only thing
        ' that tells them apart.
        CurCFG.ProfileBoolean = gBoolean.BOOLEAN_UNION
        CMDCommandStart(cmdType.CMD_JOIN_PROFILES, True)
      Case "MNUTOOLSBOOLEANINTERSECTION", "TBTOOLSBOOLEANINTERSECTION"
        CurCFG.ProfileBoolean = gBoolean.BOOLEAN_INTERSECTION
        CMDCommandStart(cmdType.CMD_JOIN_PROFILES, True)
      Case "MNUTOOLSBOOLEANDIFFERENCE", "TBTOOLSBOOLEANDIFFERENCE"
        CurCFG.ProfileBoolean = gBoolean.BOOLEAN_DIFFERENCE
        CMDCommandStart(cmdType.CMD_JOIN_PROFILES, True)
      ' The menu and toolbar names differ in wording ("SPLITCHAIN" against "SPLITGEOMETRY") but
      ' reach the same CMDSplitGeometry routine.
      Case "MNUTOOLSSPLITCHAIN", "TBTOOLSSPLITGEOMETRY"
        CMDSplitGeometry()
      Case "MNUTOOLSFILLETENTITIES", "TBTOOLSFILLET"
        CMDCommandStart(cmdType.CMD_FILLET, True)
      Case "MNUTOOLSCHAMFERENTITIES", "TBTOOLSCHAMFER"
        CMDCommandStart(cmdType.CMD_CHAMFER, True)
      Case "MNUTOOLSADJUSTRADIUS", "TBTOOLSADJUSTRADIUS"
        CMDAdjustRadius()
      Case "MNUTOOLSTRIMENTITY", "TBTOOLSTRIM"
        CMDTrim()
      Case "MNUTOOLSEXTENDENTITY", "TBTOOLSEXTEND"
        CMDCommandStart(cmdType.CMD_EXTEND, True)
      Case "MNUTOOLSSPLITATMIDPOINT", "TBTOOLSSPLITMID"
        ' The handler named with a _Click suffix is called here as an ordinary method, so menu and
        ' toolbar both reach it through this dispatch.
        CMD_SplitAtMidpoint_Click()
      Case "MNUTOOLSSPLITENTITY", "TBTOOLSSPLIT"
        CMDSplit()
      Case "MNUTOOLSBREAKARCS", "TBTOOLSBREAKARCS"
        CMDBreakArc()
      Case "MNUTOOLSMOVEPOINT", "TBTOOLSMOVEPOINT"
        CMDMovePoint()
      Case "MNUTOOLSREVERSECHAIN", "TBTOOLSREVERSECHAIN"
        CMDChainReverse()
      ' The toolbar alias is "TBTOOLSCHAINSTARTPT", not a name built from the menu name.
      Case "MNUTOOLSMOVECHAINSTART", "TBTOOLSCHAINSTARTPT"
        CMDCommandStart(cmdType.CMD_CHAIN_START, True)
      Case "MNUTOOLSMEASUREPOINTS", "TBTOOLSMEASURE"
        CMDCommandStart(cmdType.CMD_MEASURE, False)
      Case "MNUTOOLSMEASUREANGLE", "TBTOOLSMEASUREANGLE"
        CMDCommandStart(cmdType.CMD_MEASURE_ANGLE, False)
      Case "MNUTOOLSUNIFYCHAINDIRECTIONS", "TBTOOLSUNIFYCHAINS"
        CMDUnifyChainDirections()
      ' Select and move objects
      Case "MNUEDITSELECTCHAIN", "TBEDITSELECTCHAIN"
        CMDCommandStart(cmdType.CMD_SELECT_CHAIN, True)
      Case "MNUEDITSELECTLAYER"
        ' Selecting a layer happens at once rather than through CMDCommandStart, so the viewport
        ' is redrawn on the next line to show the new selection.
        SelectLayer(ActiveLayer)
        DrawViewport(VP, Pic1, Nothing)
      Case "MNUEDITSELECTINSIDEPROFILE"
        CMDSelectInsideProfile()
      Case "MNUEDITSELECTINTERSECTING"
        CMDCommandStart(cmdType.CMD_SELECT_INTERSECTING, False)
      Case "MNUTRANSLATEMOVE", "TBTRANSLATEMOVE"
        CMDMove()
      Case "MNUTRANSLATECOPY", "TBTRANSLATECOPY"
        CMDCopySelected()
      Case "MNUTRANSLATEOFFSET", "TBTRANSLATEOFFSET"
        CMDOffset()
      Case "MNUTRANSLATEMIRROR", "TBTRANSLATEMIRROR"
        CMDMirror()
      Case "MNUTRANSLATEROTATE", "TBTRANSLATEROTATE"
        CMDRotate()
      Case "MNUTRANSLATESCALE", "TBTRANSLATESCALE"
        CMDScale()
      Case "MNUTRANSLATESHEAR", "TBTRANSLATESHEAR"
        CMDShear()
      Case "MNUTRANSLATESETWORKZERO"
        ' Setting the work zero has only a menu name and, like the measuring commands, passes
        ' False as the second argument.
        CMDCommandStart(cmdType.CMD_SELECT_WORK_ZERO, False)
    End Select
  End Sub

End Class
