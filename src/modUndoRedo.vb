Option Compare Text
Option Strict Off
Option Explicit On

Module modUndoRedo

    Public Enum EditAction
        NONE = 0
        TYPING
        INSERT
        CUT
        PASTE
        REPLACE
        REPLACEALL
    End Enum
    'Undo/Redo storage
    Public Structure UndoStorage
        ' Command identifier
        Dim Operation As cmdType
        'Layer data flag
        Dim LayerDataChanged As Boolean
        Dim DXFLayers() As DXFLayerType     'Layers currently loaded
        'Drawing data flag
        Dim DrawingDataChanged As Boolean
        Dim gFile() As GeometryEntity
    End Structure
    ''' <summary>
    ''' Entry 0 is never a snapshot; entry 1 holds the baseline state, which undo does not go past.
    ''' </summary>
    Public UndoObjects() As UndoStorage
    Public UndoStackDepth As Integer
    Public UndoTablePointer As Integer
    ''' <summary>
    ''' Set by DrawingChanged and LayersChanged and read by the next push, so those checks must run
    ''' before PushToUndoStack.
    ''' </summary>
    Private bDrawingChanged As Boolean
    Private bLayersChanged As Boolean

    Public Structure txtUndoItem
        Dim Operation As EditAction
        Dim ActiveScript As String
        Dim viewPos As Integer
        Dim cursorPos As Integer
        Dim EditorText() As String
    End Structure
    Public txtUndoObjects() As txtUndoItem
    Public txtUndoStackDepth As Integer
    Public txtUndoTablePointer As Integer


    Public Sub ClearUndoStack()

        ' Both flags are set so the first push after clearing stores full copies; the backward
        ' search in DoUndo depends on such an entry.
        ReDim UndoObjects(0)
        UndoTablePointer = 0
        bDrawingChanged = True
        bLayersChanged = True
    End Sub

    Public Function CanUndo() As cmdType
        If UndoTablePointer > 1 Then
            Return UndoObjects(UndoTablePointer).Operation
        Else
            Return cmdType.CMD_NONE
        End If
    End Function

    Public Function CanRedo() As cmdType
        If UndoTablePointer < UBound(UndoObjects) Then
            Return UndoObjects(UndoTablePointer + 1).Operation
        Else
            Return cmdType.CMD_NONE
        End If
    End Function

    Public Sub PushToUndoStack(op As cmdType)
        'Takes current state of gFile and pushes it to the undo stack
        Dim ptr As Integer

        ' A push after undos truncates the array at the new pointer, discarding the redo entries
        ' above it.
        UndoTablePointer += 1

        ' Once full, entry 1 is dropped by shifting everything down one, and the last slot is
        ' reused.
        If UndoTablePointer > UndoStackDepth Then
            UndoTablePointer = UndoStackDepth
            If UndoStackDepth > 1 AndAlso UndoObjects(1).DrawingDataChanged AndAlso Not UndoObjects(2).DrawingDataChanged Then
                UndoObjects(2).DrawingDataChanged = True
                UndoObjects(2).gFile = UndoObjects(1).gFile
            End If
            If UndoStackDepth > 1 AndAlso UndoObjects(1).LayerDataChanged AndAlso Not UndoObjects(2).LayerDataChanged Then
                UndoObjects(2).LayerDataChanged = True
                UndoObjects(2).DXFLayers = UndoObjects(1).DXFLayers
            End If
            For ptr = 1 To UndoStackDepth - 1
                UndoObjects(ptr) = UndoObjects(ptr + 1)
            Next ptr
        Else
            ' Add a new pointer into the Undo table
            ReDim Preserve UndoObjects(UndoTablePointer)
        End If

        With UndoObjects(UndoTablePointer)
            .Operation = op
            'Set drawing and layer data change flags
            .DrawingDataChanged = bDrawingChanged
            .LayerDataChanged = bLayersChanged
            'If drawing data changed then store it in the Undo stack
            If .DrawingDataChanged Then
                ' The deselect loop below starts at 1, like DrawingChanged, so index 0 is not
                ' treated as an entity.
                .gFile = gFile.Clone
                'deselect all entities before adding to undostack
                For ptr = 1 To UBound(.gFile)
                    .gFile(ptr).Selected = False
                Next ptr
            Else
                ' Placeholder only; restores skip it because the flag is False.
                ReDim .gFile(0)
            End If
            'If layers data changed then store it in the Undo stack
            If .LayerDataChanged Then
                .DXFLayers = DXFLayers.Clone
            Else
                ReDim .DXFLayers(0)
            End If
        End With

        'Update editing button status
        frmMain.UpdateButtonStates()
    End Sub

    Public Sub DoUndo()
        Dim ptr As Integer

        UndoTablePointer -= 1

        If UndoTablePointer = 0 Then Exit Sub
        'Restore the data from the Undo register
        'Find the last drawing data change recorded in the Undo stack
        ' Unchanged entries hold placeholders, so walk back to the nearest entry that stored a
        ' drawing; if none is found gFile is left as is.
        ptr = StoredEntry(UndoTablePointer, False)
        If ptr > 0 Then gFile = UndoObjects(ptr).gFile.Clone
        'Find the last layers data change recorded in the Undo stack
        ptr = StoredEntry(UndoTablePointer, True)
        If ptr > 0 Then DXFLayers = UndoObjects(ptr).DXFLayers.Clone
    End Sub

    ''' <summary>
    ''' The nearest entry at or below ptr that stored layers (bLayers) or a drawing, or 0 when none
    ''' did; the entries between hold placeholders.
    ''' </summary>
    Private Function StoredEntry(ptr As Integer, bLayers As Boolean) As Integer
        Do While ptr > 0 AndAlso Not If(bLayers, UndoObjects(ptr).LayerDataChanged, UndoObjects(ptr).DrawingDataChanged)
            ptr -= 1
        Loop
        Return ptr
    End Function

    Public Sub DoRedo()
        If UndoTablePointer = UBound(UndoObjects) Then Exit Sub

        UndoTablePointer += 1
        'Restore the data from the Undo register
        With UndoObjects(UndoTablePointer)
            ' Only the data stored in this entry is applied; the other part keeps its current
            ' value.
            If .DrawingDataChanged Then gFile = .gFile.Clone
            If .LayerDataChanged Then DXFLayers = .DXFLayers.Clone
        End With

    End Sub

    Public Function LayersChanged() As Boolean
        Dim ptr As Integer

        If UndoTablePointer = 0 Then
            bLayersChanged = False
            Return False
        End If

        ' Compares against the nearest entry that stored layers (the others hold placeholders, as
        ' DoUndo walks back past); the result is kept in bLayersChanged for the next push.
        With UndoObjects(Math.Max(StoredEntry(UndoTablePointer, True), 1))
            'Check whether DXFLayers arrays are the same
            If UBound(DXFLayers) <> UBound(.DXFLayers) Then
                bLayersChanged = True
                Return True
            End If
            'Check whether individual layer attributes are the same
            For ptr = 0 To UBound(DXFLayers)
                If DXFLayers(ptr).Name <> .DXFLayers(ptr).Name Then Exit For
                If DXFLayers(ptr).Enable <> .DXFLayers(ptr).Enable Then Exit For
                If DXFLayers(ptr).Color <> .DXFLayers(ptr).Color Then Exit For
                If DXFLayers(ptr).GSettings.EnableZStep <> .DXFLayers(ptr).GSettings.EnableZStep Then Exit For
                If DXFLayers(ptr).GSettings.ZStep <> .DXFLayers(ptr).GSettings.ZStep Then Exit For
                If DXFLayers(ptr).GSettings.ZRetract <> .DXFLayers(ptr).GSettings.ZRetract Then Exit For
                If DXFLayers(ptr).GSettings.ZApproach <> .DXFLayers(ptr).GSettings.ZApproach Then Exit For
                If DXFLayers(ptr).GSettings.ZTop <> .DXFLayers(ptr).GSettings.ZTop Then Exit For
                If DXFLayers(ptr).GSettings.ZDepth <> .DXFLayers(ptr).GSettings.ZDepth Then Exit For
                If DXFLayers(ptr).GSettings.FeedR <> .DXFLayers(ptr).GSettings.FeedR Then Exit For
                If DXFLayers(ptr).GSettings.PlungeR <> .DXFLayers(ptr).GSettings.PlungeR Then Exit For
                If DXFLayers(ptr).GSettings.ZLevelOutput <> .DXFLayers(ptr).GSettings.ZLevelOutput Then Exit For
            Next ptr
            'If data is different then update Undo storage
            If ptr <= UBound(DXFLayers) Then
                bLayersChanged = True
                Return True
            Else
                bLayersChanged = False
                Return False
            End If
        End With

    End Function

    Public Function DrawingChanged() As Boolean
        Dim ptr As Integer
        Dim ent1, ent2 As GeometryEntity

        If UndoTablePointer = 0 Then
            bDrawingChanged = False
            Return False
        End If

        ' Compares against the nearest entry that stored a drawing, as DoUndo walks back.
        With UndoObjects(Math.Max(StoredEntry(UndoTablePointer, False), 1))
            'Check if existing entity arrays are the same size
            If UBound(gFile) <> UBound(.gFile) Then
                bDrawingChanged = True
                Return True
            End If
            'Check individual entities
            For ptr = 1 To UBound(gFile)
                ent1 = gFile(ptr)
                ent2 = .gFile(ptr)
                If ent1.Type <> ent2.Type Then Exit For
                'Only check spatial parameters, don't check selection status
                If ent1.StartPt.DistanceTo(ent2.StartPt) > 0 Then Exit For
                If ent1.EndPt.DistanceTo(ent2.EndPt) > 0 Then Exit For
                ' Points must match exactly; Center is compared only for types that follow Feed in
                ' entType.
                If ent1.Type > entType.Feed Then
                    If ent1.Center.DistanceTo(ent2.Center) > 0 Then Exit For
                End If
            Next ptr
            'If data is different then update Undo storage
            If ptr <= UBound(gFile) Then
                bDrawingChanged = True
                Return True
            Else
                bDrawingChanged = False
                Return False
            End If
        End With

    End Function

#Region "TEXT EDITOR UNDO/REDO"
    Public Sub txtInitUndo(ByRef rtEditor As RichTextBox)
        'Initialise script editor Undo/Redo stack
        ReDim txtUndoObjects(0)
        ' The first push stores the initial text as entry 1, the floor that undo stops at.
        txtUndoStackDepth = 101
        txtUndoTablePointer = 0

        txtPushToUndoStack(EditAction.NONE, rtEditor)
    End Sub

    Public Function txtCanUndo() As Boolean
        If txtUndoTablePointer > 1 Then Return True

        Return False
    End Function

    Public Function txtCanRedo() As Boolean
        'Check if can do a redo
        If txtUndoTablePointer < UBound(txtUndoObjects) Then Return True

        Return False
    End Function

    Public Sub txtPushToUndoStack(op As EditAction, ByRef rtEditor As RichTextBox)
        Dim ptr As Integer

        txtUndoTablePointer += 1

        If txtUndoTablePointer > txtUndoStackDepth Then
            txtUndoTablePointer = txtUndoStackDepth
            For ptr = 1 To txtUndoStackDepth - 1
                txtUndoObjects(ptr) = txtUndoObjects(ptr + 1)
                ' Structure assignment shares the array reference, so each slot gets its own copy.
                txtUndoObjects(ptr).EditorText = txtUndoObjects(ptr + 1).EditorText.Clone
            Next
        Else
            ' Add a new pointer into the Undo table
            ReDim Preserve txtUndoObjects(txtUndoTablePointer)
        End If

        With txtUndoObjects(txtUndoTablePointer)
            .Operation = op
            ' Character nearest the top-left of the visible text, restored later to bring back the
            ' scroll position.
            .viewPos = rtEditor.GetCharIndexFromPosition(New Point(0, 1))
            .cursorPos = rtEditor.SelectionStart
            .EditorText = rtEditor.Lines.Clone
        End With

        'Update editing button status
        FrmScriptEditor.UpdateButtonStates(False)
    End Sub

    Public Sub txtDoUndo(ByRef rtEditor As RichTextBox)
        If txtUndoTablePointer <= 1 Then Exit Sub

        txtUndoTablePointer -= 1
        'Restore the data from the Undo register
        txtRestoreFromStack(rtEditor)
    End Sub

    Public Sub txtDoRedo(ByRef rtEditor As RichTextBox)
        If txtUndoTablePointer >= UBound(txtUndoObjects) Then Exit Sub

        txtUndoTablePointer += 1
        'Restore the data from the Undo register
        txtRestoreFromStack(rtEditor)
    End Sub

    Private Sub txtRestoreFromStack(ByRef rtEditor As RichTextBox)
        With rtEditor
            .Lines = txtUndoObjects(txtUndoTablePointer).EditorText.Clone()
            ' Only the last assignment sets the caret; the earlier ones move the selection through
            ' the end of the text and the saved view position first.
            .SelectionStart = .TextLength
            .SelectionStart = txtUndoObjects(txtUndoTablePointer).viewPos
            .SelectionStart = txtUndoObjects(txtUndoTablePointer).cursorPos
        End With
    End Sub
#End Region

End Module
