Namespace NnsTextBox

    ''' <summary>
    ''' Text box that takes no more than mintNnsMaxByte bytes of Shift_JIS text (a full-width
    ''' character counts 2). Typed keys past the limit are refused, and a paste that would go past
    ''' it is refused as a whole. 0 means no limit.
    ''' </summary>
    Public Class NnsTextBox
        Inherits TextBox

        Public mintNnsMaxByte As Integer = 0

        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private mstrOldText As String = ""   '直前の許容内容

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' 入力文字を加えた後のバイト数で判定
            If mintNnsMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim strNew As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar
                If Shift_JIS.GetByteCount(strNew) > mintNnsMaxByte Then
                    e.Handled = True
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            ' 貼付け等で超えた場合は直前の内容に戻す
            If mintNnsMaxByte > 0 AndAlso Shift_JIS.GetByteCount(Me.Text) > mintNnsMaxByte Then
                Dim intPos As Integer = Math.Min(Me.SelectionStart, mstrOldText.Length)
                Me.Text = mstrOldText
                Me.SelectionStart = intPos
                Exit Sub
            End If
            mstrOldText = Me.Text
            MyBase.OnTextChanged(e)
        End Sub

    End Class

End Namespace
