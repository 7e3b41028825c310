Namespace cls共通

    ''' <summary>
    ''' Small dialog that asks for a code. ShowDialog returns OK with the code in mstrCode, or
    ''' Cancel.
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        ''' <summary>
        ''' Set this before ShowDialog; the VisibleChanged handler copies it into the label each
        ''' time the form is shown.
        ''' </summary>
        Public mstrTitle As String = ""
        ''' <summary>
        ''' This is filled only in FormClosing: it holds the typed text after OK, and an empty
        ''' string after Cancel, Esc or the close box, so read it after ShowDialog returns.
        ''' </summary>
        Public mstrCode As String = ""

        Private ReadOnly lblTitle As New Label
        Private ReadOnly txtCode As New TextBox
        Private ReadOnly btnOK As New Button
        Private ReadOnly btnCancel As New Button

        Public Sub New()
            Me.Text = "NNS_MATE"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 110)

            lblTitle.SetBounds(12, 12, 276, 20)
            txtCode.SetBounds(12, 38, 276, 24)
            btnOK.SetBounds(112, 74, 85, 26)
            btnOK.Text = "OK"
            ' On a modal form, clicking a button whose DialogResult is set closes the form with
            ' that result, so neither button needs a Click handler.
            btnOK.DialogResult = DialogResult.OK
            btnCancel.SetBounds(203, 74, 85, 26)
            btnCancel.Text = "キャンセル"
            btnCancel.DialogResult = DialogResult.Cancel

            Me.Controls.AddRange(New Control() {lblTitle, txtCode, btnOK, btnCancel})
            Me.AcceptButton = btnOK     'Enter = OK
            Me.CancelButton = btnCancel 'Esc = Cancel
        End Sub

        ''' <summary>On every ShowDialog (Shown comes only the first time).</summary>
        Private Sub mFrmPassWord_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Me.Visible = False Then
                Exit Sub
            End If
            lblTitle.Text = mstrTitle
            ' The box is cleared on every show so a reused instance does not offer the previous
            ' code, and focus goes to it for typing.
            txtCode.Text = ""
            Me.ActiveControl = txtCode
        End Sub

        Private Sub mFrmPassWord_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' Closing by the title-bar box leaves DialogResult as Cancel, so only OK, by click or
            ' Enter, keeps the typed text.
            If Me.DialogResult = DialogResult.OK Then
                mstrCode = txtCode.Text
            Else
                mstrCode = ""
            End If
        End Sub

    End Class

End Namespace

