Namespace clsSYOHN

    ''' <summary>Product master look-up by company, store and code (slot 0 of mudtSYOHN).</summary>
    Public Class mclsSYOHN
        Public Structure SYOHN項目
            Public mintKAISYA As Integer   '会社
            Public mintTENPO As Integer    '店舗
            Public mlngCD As Long          '商品コード
            Public mstrNM As String        '商品名称
            Public mintESDATE As Integer   '販売開始日 yyyymmdd (0 なし)
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYOHN(0) As SYOHN項目

        ''' <summary>Starts a fresh array with one empty slot 0.</summary>
        Public Sub sub商品_Clear_All()
            mudtSYOHN = New SYOHN項目(0) {}
        End Sub

        ''' <summary>Looks up the key in slot 0; True and name/sale start filled when found.</summary>
        Public Function fnc商品_get() As Boolean
            Dim cmd As New OracleCommand("SELECT nm, esdate FROM ms_syohn WHERE kaisya = :kaisya AND tenpo = :tenpo AND cd = :cd", mcnnMate)
            cmd.Parameters.AddWithValue(":kaisya", mudtSYOHN(0).mintKAISYA)
            cmd.Parameters.AddWithValue(":tenpo", mudtSYOHN(0).mintTENPO)
            cmd.Parameters.AddWithValue(":cd", mudtSYOHN(0).mlngCD)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then
                    Return False
                End If
                mudtSYOHN(0).mstrNM = If(rdr.IsDBNull(0), "", rdr.GetString(0))
                mudtSYOHN(0).mintESDATE = If(rdr.IsDBNull(1), 0, rdr.GetInt32(1))
            End Using
            Return True
        End Function
    End Class

End Namespace
