''' <summary>
''' The printer for this report. OK writes the name into Xmlプリンター of the definition file,
''' gstrPrinterNm and slot 11 of the print-range header; Cancel changes nothing.
''' </summary>
Public Class FrmSK2146_設定

    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmSK2146.XmlData))

    Private Sub FrmSK2146_設定_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'インストール済プリンター一覧
        Try
            For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                cmbプリンター.Items.Add(strName)
            Next
        Catch ex As Exception
            ' プリンター一覧が取れない場合は入力のみ
        End Try
        cmbプリンター.Text = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim udtXml As mFrmSK2146.XmlData

        '画面定義XMLのプリンターのみ書換え
        Using sr As New System.IO.StreamReader(strFile, Shift_JIS)
            udtXml = serializer.Deserialize(sr)
        End Using
        udtXml.Xmlプリンター = cmbプリンター.Text.Trim
        Using sw As New System.IO.StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, udtXml)
        End Using

        gstrPrinterNm = udtXml.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
