Option Compare Text

''' <summary>
''' Cancel only sets the shared CancelOperation flag; the running work has to check that flag
''' itself.
''' </summary>
Public Class frmProgress
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub FrmProgress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Center this form on frmMain
        FormCenterOnForm(frmMain, Me)
        ApplyThemeColors()

    End Sub

    Private Sub FrmProgress_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        pbProgress.Value = 0
        pbProgress.Maximum = 100
        UpdateMessage()
        Me.TopMost = True
    End Sub

    Private Sub FrmProgress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Verify all user messages have been run before closing form
        MsgSW.Restart()
        Do
            Application.DoEvents()
        Loop Until MsgSW.ElapsedMilliseconds > 500
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CancelOperation = True

    End Sub

    '=============================================================================
    '
    '  Message is comprised of a string to be displayed above the progress bar
    '  If this string has a % sign somewhere in it, this will be used to
    '  display the Value p with % sign appended.
    '
    Dim strMessage As String
    Public Property Message() As String
        Get
            Return strMessage
        End Get
        Set(ByVal Value As String)
            strMessage = Value
            UpdateMessage()
        End Set
    End Property

    ''' <summary>
    ''' Set/Get property
    ''' </summary>
    Dim pbValue As Single
    Public Property Value() As Single
        Get
            Return pbValue
        End Get
        Set(ByVal Value As Single)
            pbValue = Value
            ' Values of 100 or more show a full bar, and only that upper end is clamped. CInt
            ' rounds halves to even, so 42.5 shows 42.
            pbProgress.Value = 100
            If pbValue < 100 Then pbProgress.Value = CInt(pbValue)
            UpdateMessage()
        End Set
    End Property

    Private MsgFormat As String = "##0"
    Private MsgSW As New Stopwatch
    ''' <summary>
    ''' Display the current to screen.
    ''' </summary>
    Private Sub UpdateMessage()
        Dim perValue As String
        Dim currMsg As String

        ' Without a Message nothing is shown, though Value is still stored.
        If IsNothing(strMessage) Then Exit Sub

        If Not MsgSW.IsRunning Then MsgSW.Start()

        If strMessage.Contains("%") Then
            perValue = Format(pbValue, MsgFormat)
            ' Every % is replaced and another % is appended, so "Saving % done" at 42 reads
            ' "Saving 42 done %".
            currMsg = Replace(strMessage, "%", perValue, 1, -1, CompareMethod.Text) & " %"
        Else
            currMsg = strMessage
        End If

        If lblAction.Text <> currMsg Then
            MsgSW.Restart()
        End If
        ' When the text stays the same for over 800 ms, the next call adds a decimal (42, 42.0,
        ' 42.00) so slow progress still visibly moves. The format never goes back to fewer
        ' decimals.
        If MsgSW.ElapsedMilliseconds > 800 Then
            If MsgFormat = "##0" Then
                MsgFormat = "##0.0"
            ElseIf MsgFormat = "##0.0" Then
                MsgFormat = "##0.00"
            End If
        End If

        lblAction.Text = currMsg
        ' Refresh repaints immediately instead of waiting for the message loop.
        Me.Refresh()
    End Sub
End Class
