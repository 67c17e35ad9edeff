Option Explicit On

Public Class frmRenumber
    Private Sub FrmRenumber_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()

        With CurCFG
            optRenumberAll.Checked = .Renumber_All
            optRemoveBlock.Checked = .Renumber_Remove
            optRenGoto.Checked = .Renumber_GotoOnly
            optRenNoBlank.Checked = .Renumber_AllButBlank
            optRenExisting.Checked = .Renumber_Existing

            txtStartBlock.Text = .Renumber_StartBlockNumber
            txtIncrement.Text = .Renumber_IncBlockNumber
            txtMaxDigits.Text = .Renumber_BlockMaxDigits
            chkAddSpc.Checked = .Renumber_AddSpaces
        End With
    End Sub

    Private Sub FrmRenumber_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)

        With CurCFG
            .Renumber_All = optRenumberAll.Checked
            .Renumber_Remove = optRemoveBlock.Checked
            .Renumber_GotoOnly = optRenGoto.Checked
            .Renumber_AllButBlank = optRenNoBlank.Checked
            .Renumber_Existing = optRenExisting.Checked

            ' If the text is not a number, for example "abc", ToIntOr returns the current setting,
            ' so it stays unchanged.
            .Renumber_StartBlockNumber = ToIntOr(txtStartBlock.Text, .Renumber_StartBlockNumber)
            .Renumber_IncBlockNumber = ToIntOr(txtIncrement.Text, .Renumber_IncBlockNumber)
            .Renumber_BlockMaxDigits = ToIntOr(txtMaxDigits.Text, .Renumber_BlockMaxDigits)
            .Renumber_AddSpaces = chkAddSpc.Checked
        End With
    End Sub

    Private Sub BtnRenumber_Click(sender As Object, e As EventArgs) Handles btnRenumber.Click
        ' Val reads only the leading number, so "10x" gives 10 and empty text gives 0; Fix then
        ' drops any fraction, so "2.7" gives 2.
        Dim StartBlock As Long = CLng(Fix(Val(txtStartBlock.Text)))
        Dim BlockIncrement As Long = CLng(Fix(Val(txtIncrement.Text)))
        Dim MaxDigits As Long = CLng(Fix(Val(txtMaxDigits.Text)))
        Dim LineNumberType As Integer
        Dim AddSpc As Boolean = chkAddSpc.Checked

        ' The options map to mode codes 0 to 4. If none is checked, the code stays 0, the same as
        ' removal.
        If optRemoveBlock.Checked Then LineNumberType = 0
        If optRenumberAll.Checked Then LineNumberType = 1
        If optRenNoBlank.Checked Then LineNumberType = 2
        If optRenGoto.Checked Then LineNumberType = 3
        If optRenExisting.Checked Then LineNumberType = 4

        ' Escape in the main window leaves CancelOperation set, which RenumberFile reads.
        CancelOperation = False
        ' CInt narrows each Long, so a value outside the Integer range raises OverflowException
        ' here.
        Call RenumberFile(FrmEdit.rtPgm, CInt(StartBlock), CInt(BlockIncrement), CInt(MaxDigits), LineNumberType, AddSpc)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Converts the text as CInt does, keeping the given value when the text is not a number.
    ''' </summary>
    Private Function ToIntOr(text As String, fallback As Integer) As Integer
        Try
            ' CInt rounds to the nearest even number at halves, so "2.5" gives 2 and "3.5" gives
            ' 4.
            Return CInt(text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Return fallback
        End Try
    End Function
End Class
