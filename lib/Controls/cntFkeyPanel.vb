Namespace cntFkeyPanel

    ''' <summary>
    ''' Function-key panel: a message line with a progress bar, a row of buttons F1 to F12 and,
    ''' when any of them is switched on, a second row for Shift+F1 to Shift+F12 (13 to 24).
    ''' Arrays are indexed by key number 0-24. A button click raises cntFP_Click with its key
    ''' number; the form holding the panel acts on it as on the key.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>
        ''' Indexed by key number. Only 1-24 have buttons; index 0 is cleared by mcntFP_Init but
        ''' never shown. A key's button shows only while its flag here is on and cntsubFP_Disp(1)
        ''' has run since the flag was set.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        ''' <summary>
        ''' Button caption. mcntFPstrL_NAME goes on the strip label instead, with "Shift+" in front
        ''' for keys 13-24.
        ''' </summary>
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        ''' <summary>
        ''' Used as the back colour of the key strip, not of the caption; the button text stays
        ''' black.
        ''' </summary>
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        ''' <summary>(0) maximum, (1) value; value 0 hides the bar.</summary>
        Public mcntFPintPbar(1) As Integer

        ''' <summary>
        ''' Raised by subBtn_Click with a key number from 1 to 24, and only while that key's button
        ''' is enabled.
        ''' </summary>
        Public Event cntFP_Click(ByVal intKey As Integer)

        Private mbtnF(24) As NoFocusButton
        Private mlblKey(24) As Label
        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar

        ''' <summary>
        ''' Height of one button row; each button is 4 pixels shorter, which leaves a gap between
        ''' rows.
        ''' </summary>
        Private Const C_行高 As Integer = 48

        Public Sub New()
            Dim i As Integer
            Me.TabStop = False
            Me.BackColor = Color.FromArgb(235, 235, 235)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.BackColor = Color.White
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mlblMsg.Location = New Point(4, 4)
            Me.Controls.Add(mlblMsg)
            mpbrBar.Visible = False
            Me.Controls.Add(mpbrBar)
            ' Slot 0 gets no button or label, so mbtnF(0) and mlblKey(0) stay Nothing.
            For i = 1 To 24
                mbtnF(i) = New NoFocusButton
                ' The key number in Tag lets one handler serve all 48 buttons and labels.
                mbtnF(i).Tag = i
                mbtnF(i).FlatStyle = FlatStyle.Flat
                mbtnF(i).TextAlign = ContentAlignment.BottomCenter
                mbtnF(i).Visible = False
                AddHandler mbtnF(i).Click, AddressOf subBtn_Click
                ' キー名は上部の帯
                mlblKey(i) = New Label
                mlblKey(i).Tag = i
                mlblKey(i).Dock = DockStyle.Top
                mlblKey(i).Height = 18
                mlblKey(i).TextAlign = ContentAlignment.MiddleCenter
                ' The strip covers the top of its button, so its clicks need the same handler or
                ' they would be lost.
                AddHandler mlblKey(i).Click, AddressOf subBtn_Click
                mbtnF(i).Controls.Add(mlblKey(i))
                Me.Controls.Add(mbtnF(i))
            Next
            ' Filling the public arrays shows nothing by itself; callers must call cntsubFP_Disp
            ' with the right mode afterwards.
            mcntFP_Init()
        End Sub

        ''' <summary>Switches every key off and clears names, colours, message and bar.</summary>
        Public Sub mcntFP_Init()
            Dim i As Integer
            For i = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = Color.LightGray
                mcntFPcolFColor(i) = Color.Black
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1 buttons, 5 message, 6 progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim i As Integer
            Select Case intMode
                Case 1
                    ' Set when any Shift key (13-24) is on; it decides whether the panel grows to
                    ' two rows.
                    Dim blnShift As Boolean = False
                    For i = 1 To 24
                        mbtnF(i).Visible = mcntFPintF_FUNC(i)
                        If i > 12 Then
                            mlblKey(i).Text = "Shift+" & Trim(mcntFPstrL_NAME(i))
                            If mcntFPintF_FUNC(i) Then blnShift = True
                        Else
                            mlblKey(i).Text = Trim(mcntFPstrL_NAME(i))
                        End If
                        mbtnF(i).Text = mcntFPstrB_NAME(i)
                        mbtnF(i).BackColor = mcntFPcolBColor(i)
                        mbtnF(i).ForeColor = Color.Black
                        ' 帯は文字色、暗い色なら白抜き
                        mlblKey(i).BackColor = mcntFPcolFColor(i)
                        ' GetBrightness is HSL lightness from 0 to 1, so Black (0) gets white text
                        ' and White (1) gets black.
                        If mcntFPcolFColor(i).GetBrightness() < 0.45 Then
                            mlblKey(i).ForeColor = Color.White
                        Else
                            mlblKey(i).ForeColor = Color.Black
                        End If
                    Next
                    If blnShift Then
                        ' 36 pixels for the message line, then the rows: two rows give 36 + 96 + 8
                        ' = 140, one row 36 + 48 + 4 = 88. A height change also fires OnResize,
                        ' which lays the panel out again.
                        Me.Height = 36 + C_行高 * 2 + 8
                    Else
                        Me.Height = 36 + C_行高 + 4
                    End If
                    subFP_Layout()
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    ' Refresh repaints at once, so the text shows even while the caller is still
                    ' busy. It is skipped before the window handle exists.
                    If Me.IsHandleCreated Then mlblMsg.Refresh()
                Case 6
                    If mcntFPintPbar(1) = 0 Then
                        mpbrBar.Visible = False
                    Else
                        ' Maximum is raised to the value when needed, because ProgressBar rejects
                        ' a Value above Maximum. For example, (0) = 0 and (1) = 5 give a full bar
                        ' of 5.
                        mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), mcntFPintPbar(1))
                        mpbrBar.Value = mcntFPintPbar(1)
                        mpbrBar.Visible = True
                        If Me.IsHandleCreated Then mpbrBar.Refresh()
                    End If
            End Select
        End Sub

        ''' <summary>Enables or disables the button of one key (the holding form's Fkey flags).</summary>
        Friend Sub subFP_Enabled(ByVal intKey As Integer, ByVal blnOn As Boolean)
            ' Only the buttons are switched here. subBtn_Click checks the same Enabled state, so a
            ' disabled key raises nothing.
            mbtnF(intKey).Enabled = blnOn
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subFP_Layout()
        End Sub

        ''' <summary>Message and bar on top; 12 buttons a row in groups of four.</summary>
        Private Sub subFP_Layout()
            Dim i As Integer
            Dim intW As Integer = Me.ClientSize.Width
            ' From the width, take the 4 + 4 margins, three 16-pixel group gaps and eleven 4-pixel
            ' gaps, then split the rest by 12. A width of 1000 gives (1000 - 8 - 32 - 44) \ 12 =
            ' 76; the result is never less than 40.
            Dim intBtnW As Integer = Math.Max(40, (intW - 8 - 2 * 16 - 11 * 4) \ 12)
            ' The message takes 70% of the width (at least 100 pixels) and the bar the rest (at
            ' least 40).
            mlblMsg.Size = New Size(Math.Max(100, intW * 7 \ 10), 28)
            mpbrBar.Location = New Point(mlblMsg.Right + 8, 8)
            mpbrBar.Size = New Size(Math.Max(40, intW - mlblMsg.Right - 16), 20)
            For i = 1 To 24
                Dim intCol As Integer = (i - 1) Mod 12
                Dim intRow As Integer = (i - 1) \ 12
                ' Keys 13-24 repeat the columns of 1-12 one row down. Every fourth column adds 16
                ' pixels: F6 (column 5) with 76-pixel buttons sits at 4 + 5 * 80 + 16 = 420.
                mbtnF(i).Location = New Point(4 + intCol * (intBtnW + 4) + (intCol \ 4) * 16, 36 + intRow * C_行高)
                mbtnF(i).Size = New Size(intBtnW, C_行高 - 4)
            Next
        End Sub

        Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' sender is either a button or its strip label; both carry the key number in Tag.
            Dim intKey As Integer = CInt(CType(sender, Control).Tag)
            If mbtnF(intKey).Enabled Then
                RaiseEvent cntFP_Click(intKey)
            End If
        End Sub

        ''' <summary>A button that never takes the focus, so the entry box keeps it.</summary>
        Private Class NoFocusButton
            Inherits Button
            Public Sub New()
                ' Without this, a click would move the focus from the entry box to the button.
                ' TabStop off keeps Tab from landing here.
                Me.SetStyle(ControlStyles.Selectable, False)
                Me.TabStop = False
            End Sub
        End Class

    End Class

End Namespace
