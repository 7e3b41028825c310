''' <summary>
''' The library's controls on their own: the Shift_JIS byte limit of NnsTextBox, and the
''' function-key panel's progress bar used off any form (the module's gcntFP).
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
    Public Sub NoLimitWhenZero()
        Dim txt As New NnsTextBox.NnsTextBox
        txt.Text = "あいうえおかきくけこ"
        Assert.Equal("あいうえおかきくけこ", txt.Text)
    End Sub

    <Fact>
    Public Sub PanelOffAnyFormTakesProgressAndMessages()
        Dim pnl As New cntFkeyPanel.cntFkeyPanel
        pnl.mcntFPintPbar(0) = 3
        pnl.mcntFPintPbar(1) = 5                ' past the maximum
        pnl.cntsubFP_Disp(6)
        pnl.mcntFPintPbar(1) = 0
        pnl.cntsubFP_Disp(6)
        pnl.mcntFPstrMsg = "処理中です…"
        pnl.cntsubFP_Disp(5)
        pnl.mcntFP_Init()
        Assert.False(pnl.mcntFPintF_FUNC(1))
        Assert.Equal("", pnl.mcntFPstrMsg)
    End Sub

    <Fact>
    Public Sub HeaderPanelInitEmptiesEverySlot()
        Dim hp As New cntHeadPanel.cntHeadPanel
        hp.mcntHP_NAME(0) = "商品アイテム別売上日報"
        hp.mcntHP_NAME(11) = "PRN"
        hp.mcntHP_Disp()
        hp.mcntHP_Init()
        Assert.All(hp.mcntHP_NAME, Sub(s) Assert.Equal("", s))
    End Sub

End Class
