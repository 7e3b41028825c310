''' <summary>The fetch dialog on sales lines of 2099 (made and removed here); needs DISPLAY.</summary>
Public Class FetchTests

    <Fact>
    Public Sub Fetch_day_store_and_department_ranges_in_order()
        Dim c = OpenCommDB()
        Dim f As New Frmモニター明細.mFrmモニター明細 With {.gcnnMate = c.mcnnMate}
        Try
            ExecSQL(c, "INSERT INTO tr_uriage (uridate,tenpo,bumon,maker,jan,regno,denp,gyo,kosu,dkei,ukei,urkei,hinban,colono,sizeno) " &
                    "SELECT d, t, b, 100, 4900000000000 + p, r, 1000*t + 10*b + p + 100*r, 1, 1, 500, 1000, 900, 'H' || p, 5, 2 " &
                    "FROM unnest(ARRAY[20990110,20990111]) d, generate_series(1,3) t, unnest(ARRAY[10,20,30]) b, unnest(ARRAY[12,11]) p, unnest(ARRAY[2,1]) r")
            Fetch(f, 20990111, 2, 3, 10, 20)
            Dim strCols = String.Join(",", f.gdtbOutTableM.Columns.Cast(Of DataColumn).Select(Function(x) x.ColumnName).OrderBy(Function(x) x))
            Assert.Equal("BUMON,COLONO,DENP,DKEI,GYO,HINBAN,JAN,KOSU,MAKER,REGNO,SIZENO,TENPO,UKEI,URIDATE,URKEI", strCols)
            Dim lstExp As New List(Of String)
            For Each t In {2, 3} : For Each b In {10, 20} : For Each p In {11, 12} : For Each r In {1, 2}
                            lstExp.Add(t & "/" & b & "/" & (4900000000000L + p) & "/" & r & "/20990111")
                        Next : Next : Next : Next
            Assert.Equal(lstExp, f.gdtbOutTableM.Rows.Cast(Of DataRow).Select(Function(x) x("TENPO") & "/" & x("BUMON") & "/" & x("JAN") & "/" & x("REGNO") & "/" & x("URIDATE")).ToList())
            Fetch(f, 20990112, 0, 99999, 0, 9999)
            Assert.Equal(0, f.gdtbOutTableM.Rows.Count)
        Finally
            ExecSQL(c, "DELETE FROM tr_uriage WHERE uridate BETWEEN 20990101 AND 20991231")
            c.mcnnMate.Close()
        End Try
    End Sub

    ''' <summary>Same settings as subプリント実行処理.</summary>
    Private Sub Fetch(ByVal f As Frmモニター明細.mFrmモニター明細, ByVal lngDate As Long, ByVal lngTF As Long, ByVal lngTT As Long, ByVal lngBF As Long, ByVal lngBT As Long)
        f.subPara_new()
        f.gintTABLE = 34 : f.gblnGeT明細 = True : f.gblnFrmDisp = True
        f.WindowState = FormWindowState.Minimized
        f.gPara基本(3).intOrderBy = 0 : f.gPara基本(6).intOrderBy = 1 : f.gPara基本(10).intOrderBy = 2 : f.gPara基本(20).intOrderBy = 3
        For Each i In {3, 4, 5, 10, 11, 15, 16, 18, 23, 30, 32, 34, 53, 54, 55}
            f.gPara取得M(i).blnGetFlag = True
        Next
        f.gPara基本(1).blnWhereFlag = True : f.gPara基本(1).lngFrom = lngDate : f.gPara基本(1).lngTo = lngDate
        f.gPara基本(3).blnWhereFlag = True : f.gPara基本(3).lngFrom = lngTF : f.gPara基本(3).lngTo = lngTT
        f.gPara基本(6).blnWhereFlag = True : f.gPara基本(6).lngFrom = lngBF : f.gPara基本(6).lngTo = lngBT
        f.ShowDialog()
    End Sub

End Class
