' Stand-in for the commercial DataDynamics.ActiveReports report engine (not the real product).
' Sections and the controls on them, as the layout file describes them.
Namespace DataDynamics.ActiveReports

    ''' <summary>
    ''' A band of the report: a fixed number of text rows holding its controls. Format fires before
    ''' the section is laid out; an invisible section is left out.
    ''' </summary>
    Public MustInherit Class Section
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        Public Property Name As String
        Public Property Visible As Boolean = True
        ''' <summary>Height in text rows.</summary>
        Public Property Rows As Integer
        ''' <summary>The controls in layout (index) order.</summary>
        Public ReadOnly Property Controls As New List(Of ReportControl)

        Friend Sub subOnFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    ''' <summary>Printed when the value of its DataField changes; RepeatOnPage reprints it on each new page.</summary>
    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String
        Public Property RepeatOnPage As Boolean
    End Class

    ''' <summary>The section printed once per row.</summary>
    Public Class Detail
        Inherits Section
        Public Property BackColor As Color
        Friend ReadOnly mlstBookmark As New List(Of String)

        ''' <summary>Adds a bookmark for this row; a backslash nests the part after it under the part before.</summary>
        Public Sub AddBookmark(ByVal strLabel As String)
            mlstBookmark.Add(strLabel)
        End Sub
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ReportFooter
        Inherits Section
    End Class

    ''' <summary>
    ''' A control placed on a section row at a column, a fixed number of columns wide (full-width
    ''' characters take two). A control with a DataField takes that field's value.
    ''' </summary>
    Public MustInherit Class ReportControl
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public Property DataField As String = ""
        Public Property Row As Integer
        Public Property Col As Integer
        Public Property Width As Integer
        ''' <summary>left (default), right or center.</summary>
        Public Property Align As String

        Friend MustOverride Function PrintText() As String
    End Class

    ''' <summary>
    ''' A text box. SummaryType "Sum" adds up its DataField (CDec) over the group SummaryGroup;
    ''' "Page" prints String.Format(OutputFormat, page, page count).
    ''' </summary>
    Public Class TextBox
        Inherits ReportControl
        Public Property Text As String = ""
        Public Property Value As Object
        Public Property SummaryType As String = ""
        Public Property SummaryGroup As String = ""
        Public Property OutputFormat As String = ""
        Friend mdecSum As Decimal

        Friend Overrides Function PrintText() As String
            Return Text
        End Function
    End Class

    Public Class Label
        Inherits ReportControl
        Public Property Text As String = ""

        Friend Overrides Function PrintText() As String
            Return Text
        End Function
    End Class

    ''' <summary>A horizontal rule across its width.</summary>
    Public Class Line
        Inherits ReportControl

        Friend Overrides Function PrintText() As String
            Return New String("-"c, Width)
        End Function
    End Class

End Namespace
