Imports DataDynamics.ActiveReports

''' <summary>
''' Runs the ActiveReports stand-in on the program's layout (RptSK2146_Out.rpx) with a small report
''' of its own: group sums, page layout, the printer spool file and the PDF.
''' </summary>
Public Class RptSK2146_OutTests

    ''' <summary>A report on the real layout that feeds rows of store, department, quantity, sales, cost.</summary>
    Private Class TestReport
        Inherits ActiveReport
        Private ReadOnly mRows As List(Of String())
        Private mintI As Integer

        Public Sub New(ByVal rows As List(Of String()))
            mRows = rows
            LoadLayout(GetType(SK2146.mFrmRptPrint), "SK2146.RptSK2146_Out.rpx")
            AddHandler Sections("Detail").Format, AddressOf Detail_Format
        End Sub

        Private Sub Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DataInitialize
            For Each strName As String In Split("PGMID VER SEQ HDATE TITLE TENPO HTENPOCD HTENPONM TENPOCD TENPONM SYOHN SYOHNNM BUMON BUMONNM MAKERNM HINBAN SIZENM COLONM KOSU DKEI UKEI URKEI RITU DATE")
                Fields.Add(strName)
            Next
        End Sub

        ' ブックマークはラベル (lblTenpo, lbltenponm, lblBUMON, lblBUMONNM) の値から
        Private Sub Detail_Format(ByVal sender As Object, ByVal e As EventArgs)
            Dim sec As Detail = CType(Sections("Detail"), Detail)
            sec.AddBookmark("(店舗：" & CType(sec.Controls(2), Label).Text & ")" & CType(sec.Controls(3), Label).Text &
                            "\(部門：" & CType(sec.Controls(14), Label).Text & ")" & CType(sec.Controls(15), Label).Text)
        End Sub

        Private Sub Fetch(ByVal sender As Object, ByVal e As FetchEventArgs) Handles Me.FetchData
            e.EOF = mintI >= mRows.Count
            If e.EOF Then Exit Sub
            Dim r() As String = mRows(mintI)
            mintI += 1
            Fields("TITLE").Value = "売上日報"
            Fields("TENPO").Value = r(0)
            Fields("TENPOCD").Value = r(0)
            Fields("TENPONM").Value = "店" & r(0)
            Fields("BUMON").Value = r(1)
            Fields("BUMONNM").Value = "部門" & r(1)
            Fields("KOSU").Value = r(2)
            Fields("URKEI").Value = r(3)
            Fields("UKEI").Value = r(3)
            Fields("DKEI").Value = r(4)
        End Sub
    End Class

    Private Shared Function fncRows(ByVal intExtra As Integer) As List(Of String())
        Dim lst As New List(Of String()) From {
            New String() {"1", "10", "1", "1,000", "500"}, New String() {"1", "10", "2", "3,000", "2,700"},
            New String() {"1", "20", "0", "0", "0"}, New String() {"2", "10", "4", "2,000", "1,000"}}
        For i As Integer = 1 To intExtra
            lst.Add({"2", "30", "1", "100", "50"})
        Next
        Return lst
    End Function

    <Fact>
    Public Sub GroupFootersSumTheirGroup()
        Dim rpt As New TestReport(fncRows(0))
        rpt.Run()
        Dim lst As List(Of String) = rpt.Document.Pages(0).Lines
        Dim lstDept As List(Of String) = lst.Where(Function(s) s.Contains("アイテム計")).ToList()
        Dim lstStore As List(Of String) = lst.Where(Function(s) s.Contains("店舗計")).ToList()
        Assert.Equal(3, lstDept.Count)
        Assert.Matches("\s3\s+4,000\s+4,000\s+3,200$", lstDept(0))
        Assert.Matches("\s0\s+0\s+0\s+0$", lstDept(1))
        Assert.Matches("\s3\s+4,000\s+4,000\s+3,200$", lstStore(0))
        Assert.Matches("\s4\s+2,000\s+2,000\s+1,000$", lstStore(1))
        Assert.Equal({"(店舗：1)店1\(部門：10)部門10", "(店舗：1)店1\(部門：20)部門20", "(店舗：2)店2\(部門：10)部門10"},
                     rpt.Document.Bookmarks.Select(Function(b) b.Label).ToArray())
    End Sub

    <Fact>
    Public Sub PagesHaveFixedLinesHeadersAndNumbers()
        Dim rpt As New TestReport(fncRows(60))
        rpt.Run()
        Dim intCount As Integer = rpt.Document.Pages.Count
        Assert.True(intCount > 1)
        For p As Integer = 0 To intCount - 1
            Dim lst As List(Of String) = rpt.Document.Pages(p).Lines
            Assert.Equal(45, lst.Count)
            Assert.Contains("売上日報", lst(0))
            Assert.Equal("- " & (p + 1) & " / " & intCount & " -", lst(44).Trim())
        Next
    End Sub

    <Fact>
    Public Sub PrintSpoolsAndPdfHoldThePages()
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "sk2146spool" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", strDir)
        Dim rpt As New TestReport(fncRows(0))
        rpt.Run()
        rpt.Document.Print()
        Dim strText As String = IO.File.ReadAllText(IO.Path.Combine(strDir, "Default.txt"))
        Assert.Equal(String.Join(vbLf, rpt.Document.Pages(0).Lines) & vbLf & vbFormFeed, strText)

        Dim strPdf As String = IO.Path.Combine(strDir, "a.pdf")
        Dim objPdf As New PdfExport
        objPdf.Export(rpt.Document, strPdf)
        Dim strData As String = Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(strPdf))
        Assert.StartsWith("%PDF-1.4", strData)
        Assert.Contains("58F24E0A65E55831", strData)   ' 売上日報
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", Nothing)
    End Sub

End Class
