Namespace cntHeadPanel

    ''' <summary>
    ''' Header panel of a form: slot 0 the title (large), 1 program name, 2 version, then label and
    ''' value pairs 3/4 store, 5/6 terminal, 7/8 operator, 9/10 spare, and 11 the printer.
    ''' mcntHP_Disp shows what the slots hold.
    ''' </summary>
    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME(11) As String

        Private mlblName(11) As Label

        Public Sub New()
            Dim i As Integer
            Me.Height = 90
            Me.BackColor = Color.FromArgb(220, 230, 245)
            Me.BorderStyle = BorderStyle.FixedSingle
            Me.TabStop = False
            For i = 0 To 11
                mlblName(i) = New Label
                mlblName(i).AutoSize = True
                mlblName(i).Padding = New Padding(0, 0, 0, 3)   '下線等が欠けないよう
                Me.Controls.Add(mlblName(i))
            Next
            ' タイトル
            mlblName(0).Font = New Font("IPAGothic", 20.0F, FontStyle.Bold)
            mlblName(0).Location = New Point(12, 8)
            ' プログラム名・Ver
            mlblName(1).Location = New Point(12, 58)
            mlblName(2).Location = New Point(110, 58)
            ' 店舗・端末・担当者（ラベル, 値）
            For i = 3 To 10
                mlblName(i).Location = New Point(250 + ((i - 3) \ 2) * 160 + ((i - 3) Mod 2) * 80, 58)
            Next
            ' プリンター
            mlblName(11).Location = New Point(570, 20)
            mcntHP_Init()
        End Sub

        ''' <summary>Empties every slot.</summary>
        Public Sub mcntHP_Init()
            Dim i As Integer
            For i = 0 To 11
                mcntHP_NAME(i) = ""
            Next
            mcntHP_Disp()
        End Sub

        ''' <summary>Shows the slots.</summary>
        Public Sub mcntHP_Disp()
            Dim i As Integer
            For i = 0 To 11
                mlblName(i).Text = mcntHP_NAME(i)
            Next
            If mcntHP_NAME(11) <> "" Then
                mlblName(11).Text = "プリンター: " & mcntHP_NAME(11)
            End If
        End Sub

    End Class

End Namespace
