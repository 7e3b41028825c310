' Stand-in for the commercial DataDynamics.ActiveReports report engine (not the real product).
' Only what RptSK2146_Out and mFrmRptPrint call: layout loading, Fields, DataInitialize/FetchData,
' group breaks, summaries, Format events, bookmarks and pages as text lines.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' A report: sections read from an embedded layout (LoadLayout), filled row by row from
    ''' FetchData by Run, and laid out as text lines on pages of a fixed number of lines.
    ''' </summary>
    Public Class ActiveReport

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        ''' <summary>FetchData arguments: set EOF to True when there is no more row.</summary>
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection

        Private mobjDocument As New Document
        ''' <summary>
        ''' In this stub a page is a fixed count of text lines, 45 unless LoadLayout reads
        ''' linesPerPage; ActiveReports instead fits sections against the printed page size.
        ''' </summary>
        Private mintLinesPerPage As Integer = 45
        Private mlstHeader As List(Of GroupHeader)      ' グループヘッダー (外側から)
        Private mlstFooter As List(Of GroupFooter)      ' 対応するフッター (外側から)
        Private mlstSum As List(Of TextBox)             ' 集計テキストボックス
        Private mintOpen As Integer                     ' 開いているグループ数 (外側から)
        Private mlstPages As List(Of List(Of String))   ' ページごとの本文行
        Private mlstBody As List(Of String)             ' 作成中ページの本文行
        Private mintBodyMax As Integer                  ' 1ページの本文行数
        Private mintHeadRows As Integer                 ' ページヘッダー行数
        Private mintPageNo As Integer
        Private mintPageCount As Integer

        ''' <summary>The document Run produced.</summary>
        Public ReadOnly Property Document As Document
            Get
                Return mobjDocument
            End Get
        End Property

        ''' <summary>
        ''' Reads the layout resource from objType's assembly: a Report element (linesPerPage) with
        ''' Section elements in print order, each holding TextBox, Label and Line elements in index
        ''' order.
        ''' </summary>
        Public Sub LoadLayout(ByVal objType As Type, ByVal strResourceName As String)
            Dim xdoc As New Xml.XmlDocument
            Using stm As IO.Stream = objType.Assembly.GetManifestResourceStream(strResourceName)
                xdoc.Load(stm)
            End Using
            mintLinesPerPage = CInt(xdoc.DocumentElement.GetAttribute("linesPerPage"))
            For Each xsec As Xml.XmlElement In xdoc.DocumentElement.SelectNodes("Section")
                Dim sec As Section = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & xsec.GetAttribute("type"))), Section)
                sec.Name = xsec.GetAttribute("name")
                sec.Rows = CInt("0" & xsec.GetAttribute("rows"))
                sec.Visible = xsec.GetAttribute("visible") <> "false"
                If TypeOf sec Is GroupHeader Then
                    CType(sec, GroupHeader).DataField = xsec.GetAttribute("dataField")
                    CType(sec, GroupHeader).RepeatOnPage = xsec.GetAttribute("repeat") = "true"
                End If
                For Each xctl As Xml.XmlElement In xsec.ChildNodes.OfType(Of Xml.XmlElement)()
                    Dim ctl As ReportControl = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & xctl.Name)), ReportControl)
                    ctl.Name = xctl.GetAttribute("name")
                    ctl.Row = CInt("0" & xctl.GetAttribute("row"))
                    ctl.Col = CInt("0" & xctl.GetAttribute("col"))
                    ctl.Width = CInt("0" & xctl.GetAttribute("width"))
                    ctl.Align = xctl.GetAttribute("align")
                    ctl.DataField = xctl.GetAttribute("dataField")
                    ctl.Visible = xctl.GetAttribute("visible") <> "false"
                    If TypeOf ctl Is TextBox Then
                        With CType(ctl, TextBox)
                            .Text = xctl.GetAttribute("text")
                            .SummaryType = xctl.GetAttribute("summary")
                            .SummaryGroup = xctl.GetAttribute("group")
                            .OutputFormat = xctl.GetAttribute("format")
                        End With
                    ElseIf TypeOf ctl Is Label Then
                        CType(ctl, Label).Text = xctl.GetAttribute("text")
                    End If
                    sec.Controls.Add(ctl)
                Next
                Sections.Add(sec)
            Next
        End Sub

        ''' <summary>
        ''' Runs the report: DataInitialize, then FetchData until EOF. A group header is printed
        ''' when its DataField value changes, after the footers of the groups it closes (inner
        ''' first); at the end every open group's footer is printed.
        ''' </summary>
        Public Sub Run()
            Dim e As New FetchEventArgs
            Dim strValue() As String
            Dim intBreak As Integer

            mobjDocument = New Document
            mlstPages = New List(Of List(Of String))
            mlstBody = New List(Of String)
            mlstPages.Add(mlstBody)
            mlstHeader = Sections.OfType(Of GroupHeader).ToList()
            mlstFooter = Sections.OfType(Of GroupFooter).Reverse().ToList()
            mlstSum = Sections.SelectMany(Function(s) s.Controls.OfType(Of TextBox)()).Where(Function(t) t.SummaryType = "Sum").ToList()
            mintOpen = 0
            mintHeadRows = Sections.OfType(Of PageHeader).Where(Function(s) s.Visible).Sum(Function(s) s.Rows)
            mintBodyMax = mintLinesPerPage - mintHeadRows - Sections.OfType(Of PageFooter).Where(Function(s) s.Visible).Sum(Function(s) s.Rows)
            ReDim strValue(mlstHeader.Count - 1)

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            For Each sec As Section In Sections.OfType(Of ReportHeader)()
                subPrintSection(sec)
            Next

            Do
                Dim dicPrev As Dictionary(Of String, Object) = Fields.fncSave()
                e.EOF = True
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do

                ' ブレイクしたグループ
                intBreak = mintOpen
                For g As Integer = 0 To mintOpen - 1
                    If CStr(Fields(mlstHeader(g).DataField).Value) <> strValue(g) Then
                        intBreak = g
                        Exit For
                    End If
                Next
                If intBreak < mintOpen Then
                    ' フッターは前の行の値で印字
                    Dim dicNow As Dictionary(Of String, Object) = Fields.fncSave()
                    Fields.subRestore(dicPrev)
                    subCloseGroups(intBreak)
                    Fields.subRestore(dicNow)
                End If
                For g As Integer = intBreak To mlstHeader.Count - 1
                    strValue(g) = CStr(Fields(mlstHeader(g).DataField).Value)
                    For Each txt As TextBox In mlstSum
                        If txt.SummaryGroup = mlstHeader(g).Name Then txt.mdecSum = 0
                    Next
                    subPrintSection(mlstHeader(g))
                    mintOpen = g + 1
                Next

                ' 集計
                For Each txt As TextBox In mlstSum
                    txt.mdecSum += CDec(Fields(txt.DataField).Value)
                Next
                For Each sec As Section In Sections.OfType(Of Detail)()
                    subPrintSection(sec)
                Next
            Loop

            subCloseGroups(0)
            For Each sec As Section In Sections.OfType(Of ReportFooter)()
                subPrintSection(sec)
            Next

            ' ページヘッダー・フッターを付けてページ作成
            mintPageCount = mlstPages.Count
            For p As Integer = 0 To mlstPages.Count - 1
                Dim pg As New Page
                mintPageNo = p + 1
                For Each sec As Section In Sections.OfType(Of PageHeader)()
                    pg.Lines.AddRange(fncLayout(sec))
                Next
                pg.Lines.AddRange(mlstPages(p))
                For Each sec As Section In Sections.OfType(Of PageFooter)()
                    Dim lstFoot As List(Of String) = fncLayout(sec)
                    Do While lstFoot.Count > 0 AndAlso pg.Lines.Count < mintHeadRows + mintBodyMax
                        pg.Lines.Add("")
                    Loop
                    pg.Lines.AddRange(lstFoot)
                Next
                mobjDocument.Pages.Add(pg)
            Next
        End Sub

        ''' <summary>Prints the footers of the open groups from the innermost down to group intFrom.</summary>
        Private Sub subCloseGroups(ByVal intFrom As Integer)
            For g As Integer = mintOpen - 1 To intFrom Step -1
                mintOpen = g
                subPrintSection(mlstFooter(g))
            Next
        End Sub

        ''' <summary>Lays out a section onto the current page and keeps the detail's bookmarks.</summary>
        Private Sub subPrintSection(ByVal sec As Section)
            Dim lst As List(Of String) = fncLayout(sec)

            ' 改ページ (繰り返すグループヘッダーを新しいページの先頭に)
            If mlstBody.Count > 0 AndAlso mlstBody.Count + lst.Count > mintBodyMax Then
                mlstBody = New List(Of String)
                mlstPages.Add(mlstBody)
                For g As Integer = 0 To mintOpen - 1
                    If mlstHeader(g).RepeatOnPage Then mlstBody.AddRange(fncLayout(mlstHeader(g)))
                Next
            End If
            mlstBody.AddRange(lst)

            If TypeOf sec Is Detail Then
                For Each str As String In CType(sec, Detail).mlstBookmark
                    If Not mobjDocument.Bookmarks.Exists(Function(b) b.Label = str) Then
                        mobjDocument.Bookmarks.Add(New Bookmark With {.Label = str, .PageIndex = mlstPages.Count - 1, .LineIndex = mintHeadRows + mlstBody.Count - lst.Count})
                    End If
                Next
                CType(sec, Detail).mlstBookmark.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Binds the section's controls to their fields or summaries, raises Format and returns
        ''' its rows as text (none when the section is invisible).
        ''' </summary>
        Private Function fncLayout(ByVal sec As Section) As List(Of String)
            Dim lst As New List(Of String)
            Dim intWidth As Integer = 0

            For Each ctl As ReportControl In sec.Controls
                If TypeOf ctl Is TextBox Then
                    With CType(ctl, TextBox)
                        Select Case .SummaryType
                            Case "Sum"
                                .Value = .mdecSum
                                .Text = Strings.Format(.mdecSum, .OutputFormat)
                            Case "Page"
                                .Text = String.Format(.OutputFormat, mintPageNo, mintPageCount)
                            Case Else
                                If .DataField <> "" Then
                                    .Value = Fields(.DataField).Value
                                    .Text = CStr(.Value)
                                End If
                        End Select
                    End With
                ElseIf TypeOf ctl Is Label AndAlso ctl.DataField <> "" Then
                    CType(ctl, Label).Text = CStr(Fields(ctl.DataField).Value)
                End If
                intWidth = Math.Max(intWidth, ctl.Col + ctl.Width)
            Next
            sec.subOnFormat()
            If Not sec.Visible Then Return lst

            For r As Integer = 0 To sec.Rows - 1
                ' Each row is built as a grid of character columns, and the page keeps only plain
                ' strings; ActiveReports draws its controls with fonts at measured positions
                ' rather than producing text lines.
                Dim chrCell() As Char = New String(" "c, intWidth + 1).ToCharArray()
                For Each ctl As ReportControl In sec.Controls
                    If ctl.Visible AndAlso ctl.Row = r Then
                        Dim intPos As Integer = ctl.Col
                        For Each ch As Char In fncFit(ctl.PrintText(), ctl.Width, ctl.Align)
                            chrCell(intPos) = ch
                            If fncWidth(ch) = 2 Then chrCell(intPos + 1) = ChrW(0)    ' 全角の右半分
                            intPos += fncWidth(ch)
                        Next
                    End If
                Next
                lst.Add(New String(chrCell.Where(Function(c) c <> ChrW(0)).ToArray()).TrimEnd())
            Next
            Return lst
        End Function

        ''' <summary>Display width of a character: 1 for ASCII and half-width kana, else 2.</summary>
        Friend Shared Function fncWidth(ByVal ch As Char) As Integer
            If AscW(ch) < &H80 OrElse (AscW(ch) >= &HFF61 AndAlso AscW(ch) <= &HFF9F) Then Return 1
            Return 2
        End Function

        ''' <summary>Cuts or pads a text to exactly intWidth columns, aligned left, right or center.</summary>
        Friend Shared Function fncFit(ByVal strText As String, ByVal intWidth As Integer, ByVal strAlign As String) As String
            Dim sb As New Text.StringBuilder
            Dim intLen As Integer = 0
            For Each ch As Char In If(strText, "")
                If intLen + fncWidth(ch) > intWidth Then Exit For
                sb.Append(ch)
                intLen += fncWidth(ch)
            Next
            Dim intPad As Integer = intWidth - intLen
            Select Case strAlign
                Case "right"
                    Return Space(intPad) & sb.ToString()
                Case "center"
                    Return Space(intPad \ 2) & sb.ToString() & Space(intPad - intPad \ 2)
                Case Else
                    Return sb.ToString() & Space(intPad)
            End Select
        End Function

    End Class

    ''' <summary>The report's sections, by name or index, in print order.</summary>
    Public Class SectionCollection
        Inherits ObjectModel.KeyedCollection(Of String, Section)
        Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>One data field: the value the report sets in FetchData.</summary>
    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>The report's fields, by name.</summary>
    Public Class FieldCollection
        Private ReadOnly mdicField As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal strName As String)
            mdicField(strName) = New Field With {.Name = strName}
        End Sub

        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdicField(strName)
            End Get
        End Property

        Friend Function fncSave() As Dictionary(Of String, Object)
            Return mdicField.ToDictionary(Function(p) p.Key, Function(p) p.Value.Value)
        End Function

        Friend Sub subRestore(ByVal dicValue As Dictionary(Of String, Object))
            For Each p As KeyValuePair(Of String, Object) In dicValue
                mdicField(p.Key).Value = p.Value
            Next
        End Sub
    End Class

End Namespace
