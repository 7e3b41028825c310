' Stand-in for the commercial DataDynamics.ActiveReports report engine (not the real product).
' The run report: pages of text lines, bookmarks, and a printer stand-in that spools to a text file.
Namespace DataDynamics.ActiveReports

    ''' <summary>The pages and bookmarks a report run produced.</summary>
    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Bookmarks As New List(Of Bookmark)
        Public ReadOnly Property Printer As New Printer

        ''' <summary>Sends the pages to Printer (the printer stand-in).</summary>
        Public Sub Print()
            Printer.subPrint(Me)
        End Sub

        ''' <summary>All pages as text: each page's lines followed by a form feed.</summary>
        Friend Function fncText() As String
            Dim sb As New Text.StringBuilder
            For Each pg As Page In Pages
                For Each str As String In pg.Lines
                    sb.Append(str).Append(vbLf)
                Next
                sb.Append(vbFormFeed)
            Next
            Return sb.ToString()
        End Function
    End Class

    ''' <summary>One page: its text lines, page header and footer included.</summary>
    Public Class Page
        Public ReadOnly Property Lines As New List(Of String)
    End Class

    ''' <summary>A bookmark and where it points: page index and line on that page.</summary>
    Public Class Bookmark
        Public Property Label As String
        Public Property PageIndex As Integer
        Public Property LineIndex As Integer
    End Class

    ''' <summary>
    ''' Printer stand-in: printing writes the pages into "(printer name).txt" in the spool folder
    ''' (environment variable PRINTER_SPOOL, else "spool" beside the program). An empty name is the
    ''' default printer, "Default".
    ''' </summary>
    Public Class Printer
        Public Property PrinterName As String = ""

        Friend Sub subPrint(ByVal objDocument As Document)
            Dim strDir As String = Environment.GetEnvironmentVariable("PRINTER_SPOOL")
            If String.IsNullOrEmpty(strDir) Then strDir = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spool")
            Dim strName As String = If(String.IsNullOrEmpty(PrinterName), "Default", PrinterName)
            ' ファイル名に使えない文字 (\\server\printer など)
            For Each ch As Char In IO.Path.GetInvalidFileNameChars().Concat({"\"c, ":"c})
                strName = strName.Replace(ch, "_"c)
            Next
            IO.Directory.CreateDirectory(strDir)
            IO.File.WriteAllText(IO.Path.Combine(strDir, strName & ".txt"), objDocument.fncText())
        End Sub
    End Class

End Namespace
