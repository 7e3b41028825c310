Namespace Frmモニター明細

    ''' <summary>
    ''' Fetch dialog. Each time it is shown it selects, from the table in gintTABLE (34 = tr_uriage
    ''' sales lines), the columns whose gPara取得M flag is on, limited by the where-slots of gPara基本
    ''' that are switched on and ordered by the slots with intOrderBy 0 and up; the result replaces
    ''' gdtbOutTableM and the form closes itself.
    ''' </summary>
    Public Class mFrmモニター明細
        Inherits Form

        ''' <summary>One where/order slot: column of the slot BETWEEN lngFrom AND lngTo; intOrderBy -1 = not ordered.</summary>
        Public Structure Para基本
            Public blnWhereFlag As Boolean
            Public lngFrom As Long
            Public lngTo As Long
            Public intOrderBy As Integer
        End Structure

        ''' <summary>One column of the numbered column list; True = selected.</summary>
        Public Structure Para取得M
            Public blnGetFlag As Boolean
        End Structure

        Private Const C_売上明細 As Integer = 34   'tr_uriage
        Private Const C_MAX As Integer = 60        'スロット最大

        Public gcnnMate As OracleConnection
        Public gintBaraType As Integer
        Public gintTABLE As Integer
        Public gblnGeT明細 As Boolean
        Public gblnGet合計 As Boolean
        Public gblnFrmDisp As Boolean
        Public gPara基本() As Para基本
        Public gPara取得M() As Para取得M
        Public gdtbOutTableM As New DataTable

        Private ReadOnly lblCount As New Label

        Public Sub New()
            Me.Text = "データ取得"
            Me.ClientSize = New Size(260, 60)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            lblCount.SetBounds(12, 20, 236, 20)
            Me.Controls.Add(lblCount)
            subPara_new()
        End Sub

        ''' <summary>Fresh slot arrays: no where, no order, no column.</summary>
        Public Sub subPara_new()
            Dim i As Integer
            gPara基本 = New Para基本(C_MAX) {}
            gPara取得M = New Para取得M(C_MAX) {}
            For i = 0 To C_MAX
                gPara基本(i).intOrderBy = -1
            Next
        End Sub

        ''' <summary>Column of a where/order slot of gPara基本 ("" = none).</summary>
        Private Function fncWhere項目(ByVal intSlot As Integer) As String
            Select Case intSlot
                Case 1 : Return "uridate"     '売上日
                Case 3 : Return "tenpo"       '店舗
                Case 4 : Return "daibunrui"   '大分類
                Case 5 : Return "bunrui"      '分類
                Case 6 : Return "bumon"       '部門
                Case 7 : Return "siire"       '仕入先
                Case 8 : Return "maker"       'メーカー
                Case 9 : Return "class"       'クラス
                Case 10 : Return "jan"        '商品
                Case 11 : Return "tanto"      '担当者
                Case 12 : Return "tokui"      '得意先
                Case 15 : Return "report"     'レポート
                Case 19 : Return "itaku"      '委託
                Case 20 : Return "regno"      'レジ
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>The numbered column list of gPara取得M ("" = none).</summary>
        Private Function fnc取得項目(ByVal intNo As Integer) As String
            Select Case intNo
                Case 3 : Return "tenpo"       '店舗
                Case 4 : Return "uridate"     '売上日
                Case 5 : Return "regno"       'レジ
                Case 6 : Return "daibunrui"   '大分類
                Case 7 : Return "bunrui"      '分類
                Case 8 : Return "siire"       '仕入先
                Case 9 : Return "class"       'クラス
                Case 10 : Return "denp"       '伝票
                Case 11 : Return "gyo"        '行
                Case 12 : Return "tanto"      '担当者
                Case 13 : Return "tokui"      '得意先
                Case 14 : Return "report"     'レポート
                Case 15 : Return "bumon"      '部門
                Case 16 : Return "maker"      'メーカー
                Case 18 : Return "jan"        '商品
                Case 19 : Return "itaku"      '委託
                Case 23 : Return "kosu"       '数量
                Case 30 : Return "ukei"       '上代計
                Case 32 : Return "dkei"       '下代計
                Case 34 : Return "urkei"      '売上計
                Case 53 : Return "hinban"     '品番
                Case 54 : Return "colono"     'カラー
                Case 55 : Return "sizeno"     'サイズ
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>On every ShowDialog (Shown comes only the first time): fetch once on screen, then close.</summary>
        Private Sub mFrmモニター明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Me.Visible = True Then
                Me.BeginInvoke(New MethodInvoker(AddressOf subデータ取得_Close))
            End If
        End Sub

        Private Sub subデータ取得_Close()
            subデータ取得()
            Me.Close()
        End Sub

        ''' <summary>Runs the one SELECT into a new gdtbOutTableM (sales lines only).</summary>
        Private Sub subデータ取得()
            Dim dtbOut As New DataTable
            Dim strSelect As String = ""
            Dim strWhere As String = ""
            Dim strOrder As String = ""
            Dim strCol As String
            Dim i As Integer
            Dim j As Integer
            Dim cmd As New OracleCommand

            If gblnGeT明細 = True And gintTABLE = C_売上明細 Then
                For i = 0 To C_MAX
                    strCol = fnc取得項目(i)
                    If gPara取得M(i).blnGetFlag = True And strCol <> "" Then
                        strSelect &= If(strSelect = "", "", ", ") & strCol & " AS """ & UCase(strCol) & """"
                    End If
                    strCol = fncWhere項目(i)
                    If gPara基本(i).blnWhereFlag = True And strCol <> "" Then
                        strWhere &= If(strWhere = "", " WHERE ", " AND ") & strCol & " BETWEEN :f" & i & " AND :t" & i
                        cmd.Parameters.AddWithValue(":f" & i, gPara基本(i).lngFrom)
                        cmd.Parameters.AddWithValue(":t" & i, gPara基本(i).lngTo)
                    End If
                Next
                '並び順 intOrderBy 0,1,2...
                For j = 0 To C_MAX
                    For i = 0 To C_MAX
                        If gPara基本(i).intOrderBy = j And fncWhere項目(i) <> "" Then
                            strOrder &= If(strOrder = "", " ORDER BY ", ", ") & fncWhere項目(i)
                        End If
                    Next
                Next

                If gblnFrmDisp = True Then
                    lblCount.Text = "データ取得中..."
                    lblCount.Refresh()
                End If
                Try
                    cmd.CommandText = "SELECT " & strSelect & " FROM tr_uriage" & strWhere & strOrder
                    cmd.Connection = gcnnMate
                    Using adp As New OracleDataAdapter(cmd)
                        adp.Fill(dtbOut)
                    End Using
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If

            gdtbOutTableM = dtbOut
            If gblnFrmDisp = True Then
                lblCount.Text = Format(dtbOut.Rows.Count, "#,0") & " 件"
                lblCount.Refresh()
            End If
        End Sub

    End Class

End Namespace
