''' <summary>Master look-ups against rows of company 9 (made and removed here).</summary>
Public Class MasterTests

    <Fact>
    Public Sub Lookups_found_and_not_found()
        Dim c = OpenCommDB()
        Try
            ExecSQL(c, "INSERT INTO ms_tenpo VALUES (9,1,'本店'); INSERT INTO ms_bumon VALUES (9,10,'シャツ'); INSERT INTO ms_maker VALUES (9,100,'ブランドA');" &
                    "INSERT INTO ms_tanto VALUES (9,7,'鈴木'); INSERT INTO ms_sname VALUES (9,8,5,'赤'); INSERT INTO ms_syohn VALUES (9,1,4900000000011,'白シャツ',20240101);" &
                    "INSERT INTO ms_system VALUES (9,4,20)")
            Dim t As New clsTENPO.mclsTENPO With {.mcnnMate = c.mcnnMate, .mobjcommDB = c, .mintKAISYA = 9, .mintCD = 1}
            Assert.True(t.fncTENPO_Check()) : Assert.Equal("本店", t.mstrTENPO_Name)
            t.mintCD = 2
            Assert.False(t.fncTENPO_Check()) : Assert.Equal("", t.mstrTENPO_Name)
            Dim b As New clsBUMON.mclsBUMON With {.mcnnMate = c.mcnnMate, .mintKaisya = 9, .mintCd = 10}
            Assert.True(b.fncBumon_Check()) : Assert.Equal("シャツ", b.mstrBumon_Name)
            Dim m As New clsMAKER.mclsMAKER With {.mcnnMate = c.mcnnMate, .mintKaisya = 9, .mintCd = 101}
            Assert.False(m.fncMaker_Check()) : Assert.Equal("", m.mstrMaker_Name)
            Dim ta As New clsTANTO.mclsTANTO With {.mcnnMate = c.mcnnMate, .mintKaisya = 9, .mlngCd = 7}
            Assert.True(ta.fncTanto_Check()) : Assert.Equal("鈴木", ta.mstrTanto_Name)
            Dim sn As New clsSNAME.mclsSNAME With {.mcnnMate = c.mcnnMate, .mintKaisya = 9, .mintMain = 8, .mlngSub = 5}
            Assert.True(sn.fncSname_Check()) : Assert.Equal("赤", sn.mstrSname_Name)
            sn.mintMain = 6
            Assert.False(sn.fncSname_Check())
            Dim sy As New clsSYOHN.mclsSYOHN With {.mcnnMate = c.mcnnMate}
            sy.sub商品_Clear_All()
            sy.mudtSYOHN(0).mintKAISYA = 9 : sy.mudtSYOHN(0).mintTENPO = 1 : sy.mudtSYOHN(0).mlngCD = 4900000000011
            Assert.True(sy.fnc商品_get())
            Assert.Equal("白シャツ", sy.mudtSYOHN(0).mstrNM) : Assert.Equal(20240101, sy.mudtSYOHN(0).mintESDATE)
            sy.mudtSYOHN(0).mintTENPO = 2
            Assert.False(sy.fnc商品_get())
            Dim st As New clsSYSTM.mclsSYSTM With {.mcnnMate = c.mcnnMate}
            st.subシステム_Clear_All()
            st.mudtSYSTM(0).mintKAISYA = 9
            Assert.True(st.fncシステム_get())
            Assert.Equal(4, st.mudtSYSTM(0).mintHAJIME) : Assert.Equal(20, st.mudtSYSTM(0).mintSIME)
        Finally
            For Each strTable In {"ms_tenpo", "ms_bumon", "ms_maker", "ms_tanto", "ms_sname", "ms_syohn", "ms_system"}
                ExecSQL(c, "DELETE FROM " & strTable & " WHERE kaisya = 9")
            Next
            c.mcnnMate.Close()
        End Try
    End Sub

End Class
