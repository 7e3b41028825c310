''' <summary>
''' The library's controls on their own: the Shift_JIS byte limit of NnsTextBox, and the
''' function-key panel's keys and progress bar used off any form (the module's gcntFP).
''' </summary>
Public Class ControlsTests

    ''' <summary>Lets a test type a character as the keyboard does.</summary>
    Private Class TypedBox
        Inherits NnsTextBox.NnsTextBox
        Public Function Type(ByVal c As Char) As Boolean
            Dim e As New KeyPressEventArgs(c)
            OnKeyPress(e)
            Return Not e.Handled
        End Function
    End Class

    <Fact>
    Public Sub TypedKeysStopAtTheByteLimit()
        Dim txt As New TypedBox With {.mintNnsMaxByte = 5}
        txt.Text = "ああ"                       ' 4 bytes
        txt.SelectionStart = txt.Text.Length
        Assert.True(txt.Type("1"c))             ' 5 bytes
        txt.Text = "ああ1"
        txt.SelectionStart = txt.Text.Length
        Assert.False(txt.Type("2"c))            ' 6 bytes: refused
        Assert.False(txt.Type("あ"c))
        Assert.True(txt.Type(ChrW(8)))          ' Backspace always passes
        txt.SelectAll()
        Assert.True(txt.Type("あ"c))            ' replaces the selection
    End Sub

    <Fact>
    Public Sub PastedTextPastTheLimitIsRefused()
        Dim txt As New NnsTextBox.NnsTextBox With {.mintNnsMaxByte = 5}
        txt.Text = "ああ1"
        txt.Text = "あああ"                     ' 6 bytes, as a paste would make it
        Assert.Equal("ああ1", txt.Text)
        txt.Text = "12345"
        Assert.Equal("12345", txt.Text)
    End Sub

    <Fact>
    Public Sub PanelShowsOnlyFlaggedKeysAndHidesTheBarAtZero()
        Dim pnl As New cntFkeyPanel.cntFkeyPanel
        pnl.mcntFPintF_FUNC(5) = True
        pnl.mcntFPstrB_NAME(5) = "表示"
        pnl.mcntFPintPbar(0) = 3
        pnl.mcntFPintPbar(1) = 5                ' past the maximum
        pnl.cntsubFP_Disp(1)
        pnl.cntsubFP_Disp(6)
        Assert.Equal({"表示"}, pnl.Controls.OfType(Of Button)().Where(Function(b) b.Visible).Select(Function(b) b.Text))
        Assert.True(pnl.Controls.OfType(Of ProgressBar)().Single().Visible)
        pnl.mcntFPintPbar(1) = 0
        pnl.cntsubFP_Disp(6)
        Assert.False(pnl.Controls.OfType(Of ProgressBar)().Single().Visible)
    End Sub

End Class
