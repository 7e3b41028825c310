Imports System.Data.OracleClient

''' <summary>
''' Masters and sales lines of company 1 for the tests, on days no one else uses, loaded into the
''' database the settings file points at.
''' </summary>
Friend Module TestData

    ''' <summary>
    ''' The report day and the day after, as integers in the form uridate is compared with. The day
    ''' after holds one sale that reports of the first day must leave out.
    ''' </summary>
    Public Const C_日 As Integer = 20301015
    Public Const C_翌日 As Integer = 20301016

    ''' <summary>
    ''' Set only after every insert has succeeded, so a failed load is retried by the next
    ''' constructor in the same process.
    ''' </summary>
    Private mblnLoaded As Boolean

    Friend Function Connect() As OracleConnection
        Dim cnn As New OracleConnection
        cnn.ConnectionString = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=nns"
        cnn.Open()
        Return cnn
    End Function

    ''' <summary>
    ''' Values bind by position as :p0, :p1, …, so the SQL must use those names in the same order as
    ''' the arguments.
    ''' </summary>
    Friend Sub Exec(ByVal cnn As OracleConnection, ByVal sql As String, ParamArray values() As Object)
        Using cmd As New OracleCommand(sql, cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue(":p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Friend Sub Load()
        If mblnLoaded Then Exit Sub
        Using cnn = Connect()
            For Each t In {"ms_tenpo", "ms_bumon", "ms_maker", "ms_tanto", "ms_syohn", "ms_sname"}
                ' Clears company 1's masters and both days' sales first, so a rerun finds exactly
                ' the rows inserted below.
                Exec(cnn, "DELETE FROM " & t & " WHERE kaisya = :p0", 1)
            Next
            Exec(cnn, "DELETE FROM tr_uriage WHERE uridate BETWEEN :p0 AND :p1", C_日, C_翌日)
            For Each r In New Object()() {New Object() {1, "本店"}, New Object() {2, "駅前店"}, New Object() {3, "郊外店"}}
                Exec(cnn, "INSERT INTO ms_tenpo VALUES (1, :p0, :p1)", r)
            Next
            Exec(cnn, "INSERT INTO ms_bumon VALUES (1, 10, 'シャツ'), (1, 20, 'パンツ')")
            Exec(cnn, "INSERT INTO ms_maker VALUES (1, 100, 'ブランドＡ'), (1, 200, 'ブランドＢ')")
            Exec(cnn, "INSERT INTO ms_tanto VALUES (1, 42, '山田')")
            ' Product rows for stores 0 to 3. シャツＡ's last column is a day before the report day
            ' and パンツＢ's is 0; the tests see these as 在庫日数 10 and 0.
            For Each intTenpo In {0, 1, 2, 3}
                Exec(cnn, "INSERT INTO ms_syohn VALUES (1, :p0, 4900000000011, 'シャツＡ', :p1)", intTenpo, 20301005)
                Exec(cnn, "INSERT INTO ms_syohn VALUES (1, :p0, 4900000000028, 'パンツＢ', 0)", intTenpo)
            Next
            Exec(cnn, "INSERT INTO ms_sname VALUES (1, 8, 1, 'レッド'), (1, 6, 2, 'Ｍ')")
            ' uridate, tenpo, bumon, maker, jan, regno, denp, gyo, kosu, dkei, ukei, urkei
            For Each r In New Object()() {New Object() {C_日, 1, 10, 100, 4900000000011L, 1, 1, 1, 1, 500, 1200, 1000},
                           New Object() {C_日, 1, 10, 100, 4900000000011L, 1, 2, 1, 3, 2700, 3600, 3000},
                           New Object() {C_日, 1, 20, 200, 4900000000028L, 2, 3, 1, 0, 0, 0, 0},
                           New Object() {C_日, 2, 10, 100, 4900000000011L, 1, 4, 1, 2, 1000, 2400, 2000},
                           New Object() {C_日, 2, 20, 200, 4900000000099L, 1, 5, 1, 1, 300, 800, 600},
                           New Object() {C_日, 3, 20, 200, 4900000000028L, 1, 6, 1, 1, 400, 1000, 1000},
                           New Object() {C_翌日, 1, 10, 100, 4900000000011L, 1, 7, 1, 5, 2500, 6000, 5000}}
                ' Every line gets the same 品番, color 1 and size 2, which match the ms_sname rows.
                ' JAN …099 has no product row, and the third line sells 0 pieces with all amounts
                ' 0.
                Exec(cnn, "INSERT INTO tr_uriage (uridate, tenpo, bumon, maker, jan, regno, denp, gyo, kosu, dkei, ukei, urkei, hinban, colono, sizeno) " &
                          "VALUES (:p0, :p1, :p2, :p3, :p4, :p5, :p6, :p7, :p8, :p9, :p10, :p11, 'H-01', 1, 2)", r)
            Next
        End Using
        mblnLoaded = True
    End Sub

End Module
