' Stand-in for the commercial DataDynamics.ActiveReports report engine (not the real product).
' The preview control: the pages as text, the bookmarks in a tree beside them.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' Shows a document's pages as text, one after the other with a page rule between them, and
    ''' its bookmarks in a tree (backslash = nesting); choosing a bookmark scrolls to its line.
    ''' Characters are drawn on fixed cells (full-width = two) so the columns line up.
    ''' </summary>
    Public Class Viewer
        Inherits UserControl

        Private ReadOnly mtrvBookmark As New TreeView With {.Dock = DockStyle.Left, .Width = 200, .HideSelection = False}
        Private ReadOnly mpnlScroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.White}
        Private ReadOnly mpnlPages As New Panel With {.Location = New Point(0, 0), .Size = New Size(0, 0)}   ' 全行の描画面
        Private ReadOnly mfntText As New Font("IPAGothic", 9)
        Private ReadOnly msngCell As Single          ' 半角1文字の幅
        Private ReadOnly mintLineHeight As Integer
        Private mobjDocument As Document
        Private ReadOnly mlstLine As New List(Of String)
        Private mintPageTop() As Integer             ' 各ページ先頭の行

        Public Sub New()
            mpnlScroll.Controls.Add(mpnlPages)
            Controls.Add(mpnlScroll)
            Controls.Add(New Splitter With {.Dock = DockStyle.Left})
            Controls.Add(mtrvBookmark)
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                msngCell = g.MeasureString("0000000000", mfntText, PointF.Empty, StringFormat.GenericTypographic).Width / 10
            End Using
            mintLineHeight = mfntText.Height + 2
            AddHandler mpnlPages.Paint, AddressOf subPages_Paint
            AddHandler mtrvBookmark.AfterSelect, AddressOf subBookmark_AfterSelect
        End Sub

        ''' <summary>The document shown.</summary>
        Public Property Document As Document
            Get
                Return mobjDocument
            End Get
            Set(ByVal value As Document)
                mobjDocument = value
                subShow()
            End Set
        End Property

        Private Sub subShow()
            Dim intCols As Integer = 0
            ReDim mintPageTop(mobjDocument.Pages.Count - 1)

            ' ページを順に (ページの間に区切り線)
            mlstLine.Clear()
            For p As Integer = 0 To mobjDocument.Pages.Count - 1
                ' In this stub the pages are joined into one scrolling list of text lines, with a
                ' row of "=" and the page number inserted before each page after the first; the
                ' ActiveReports viewer instead draws each page as rendered page output rather than
                ' as text rows.
                If p > 0 Then mlstLine.Add(New String("="c, 60) & " " & (p + 1) & " / " & mobjDocument.Pages.Count & " " & New String("="c, 60))
                mintPageTop(p) = mlstLine.Count
                mlstLine.AddRange(mobjDocument.Pages(p).Lines)
            Next
            For Each str As String In mlstLine
                intCols = Math.Max(intCols, str.Sum(Function(c) ActiveReport.fncWidth(c)))
            Next
            mpnlPages.Size = New Size(CInt((intCols + 2) * msngCell), (mlstLine.Count + 1) * mintLineHeight)
            mpnlPages.Invalidate()

            ' しおり
            mtrvBookmark.Nodes.Clear()
            For Each bm As Bookmark In mobjDocument.Bookmarks
                Dim nodes As TreeNodeCollection = mtrvBookmark.Nodes
                For Each strPart As String In bm.Label.Split("\"c)
                    Dim node As TreeNode = nodes.Cast(Of TreeNode)().FirstOrDefault(Function(n) n.Text = strPart)
                    If node Is Nothing Then
                        node = nodes.Add(strPart)
                        node.Tag = bm
                    End If
                    nodes = node.Nodes
                Next
            Next
            mtrvBookmark.ExpandAll()
        End Sub

        Private Sub subPages_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            For i As Integer = Math.Max(0, e.ClipRectangle.Top \ mintLineHeight) To Math.Min(mlstLine.Count - 1, e.ClipRectangle.Bottom \ mintLineHeight)
                Dim intCol As Integer = 1
                For Each ch As Char In mlstLine(i)
                    If ch <> " "c Then e.Graphics.DrawString(ch, mfntText, Brushes.Black, intCol * msngCell, i * mintLineHeight, StringFormat.GenericTypographic)
                    intCol += ActiveReport.fncWidth(ch)
                Next
            Next
        End Sub

        Private Sub subBookmark_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            Dim bm As Bookmark = CType(e.Node.Tag, Bookmark)
            If e.Action = TreeViewAction.Unknown Then Exit Sub   ' 表示時の自動選択では動かさない
            mpnlScroll.AutoScrollPosition = New Point(0, (mintPageTop(bm.PageIndex) + bm.LineIndex) * mintLineHeight)
        End Sub

    End Class

End Namespace
