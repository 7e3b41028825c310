''' <summary>
''' The report form: runs RptSK2146_Out with the progress in gcntFP, then by gintPrintType
''' previews it until closed (1), prints it on gstrPrinterNm, the default printer when empty (2),
''' or writes it as a PDF to gobjCommDB.mstrCSV_Write_File_Name (3); 2 and 3 close the form.
''' The preview closes with Esc, F1 or the panel's F1 終了 button.
''' </summary>
Public Class mFrmRptPrint

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = gHeaderTitle
        Me.Bounds = Screen.PrimaryScreen.WorkingArea
        ' 進捗表示用ファンクションキーパネル (F1 終了のみ)
        With gcntFP
            .mcntFP_Init()
            .mcntFPintF_FUNC(1) = True
            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = "終了"
            .cntsubFP_Disp(1)
            .Dock = DockStyle.Bottom
        End With
        Me.Controls.Add(gcntFP)
        AddHandler gcntFP.cntFP_Click, AddressOf gcntFP_Click
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' gdtbMain の行数を作成時に取り込むので、レポートは表示後に作成
        Dim rpt As New RptSK2146_Out
        Me.Refresh()
        Me.Cursor = Cursors.WaitCursor
        rpt.Run()
        Me.Cursor = Cursors.Default

        Select Case gintPrintType
            Case 1  '表示
                Viewer1.Document = rpt.Document
            Case 2  '即印字
                rpt.Document.Printer.PrinterName = gstrPrinterNm
                rpt.Document.Print()
                Me.Close()
            Case 3  'ＰＤＦ
                Dim objPdf As New DataDynamics.ActiveReports.PdfExport
                objPdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Esc・F1 で閉じる
        If e.KeyCode = Keys.Escape Or e.KeyCode = Keys.F1 Then
            Me.Close()
        End If
    End Sub

    Private Sub gcntFP_Click(ByVal intKey As Integer)
        If intKey = 1 Then
            Me.Close()
        End If
    End Sub

    Private Sub mFrmRptPrint_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' 共用のパネルはフォームと一緒に破棄しない
        RemoveHandler gcntFP.cntFP_Click, AddressOf gcntFP_Click
        Me.Controls.Remove(gcntFP)
    End Sub

End Class
