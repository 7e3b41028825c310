Imports System.IO
Imports System.Text
Imports System.Data.OracleClient

''' <summary>Common object opened on a copy of the built settings file (needs db/setup.sh run).</summary>
Friend Module TestCommDB
    Friend ReadOnly SJIS As Encoding = Encoding.GetEncoding("shift_jis")

    Friend Function NewAppDir() As String
        Dim strDir = Path.Combine(Path.GetTempPath(), "sk2146t_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "NNS_MATE.xml"), Path.Combine(strDir, "INI", "NNS_MATE.xml"))
        Return strDir
    End Function

    Friend Function OpenCommDB() As clsCommDB.mclsCommDB
        Dim c As New clsCommDB.mclsCommDB With {.mstrPATH = NewAppDir()}
        Assert.True(c.pfc共通開始())
        Assert.True(c.pfcDBOpen())
        Return c
    End Function

    Friend Sub ExecSQL(ByVal c As clsCommDB.mclsCommDB, ByVal strSQL As String)
        Call New OracleCommand(strSQL, c.mcnnMate).ExecuteNonQuery()
    End Sub
End Module

Public Class CommDBTests

    <Fact>
    Public Sub Settings_missing_or_bad_gives_False()
        Dim strDir = Path.Combine(Path.GetTempPath(), "sk2146t_" & Guid.NewGuid().ToString("N"))
        Assert.False(New clsCommDB.mclsCommDB With {.mstrPATH = strDir}.pfc共通開始())
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        File.WriteAllText(Path.Combine(strDir, "INI", "NNS_MATE.xml"), "<bad")
        Assert.False(New clsCommDB.mclsCommDB With {.mstrPATH = strDir}.pfc共通開始())
    End Sub

    <Fact>
    Public Sub Settings_read_and_written_back_in_ShiftJIS()
        Dim c As New clsCommDB.mclsCommDB With {.mstrPATH = NewAppDir()}
        Assert.True(c.pfc共通開始())
        Assert.Equal("1", c.Xml初期設定.Xml会社)
        Assert.Equal("99999", c.Xml初期設定.Xml処理店舗)
        c.Xml初期設定.Xml担当者 = "7"
        c.Xml初期設定.XmlCSV_WRITE_PATHLast = "/tmp/テスト"
        c.psb共通終了()
        Dim strText = File.ReadAllText(Path.Combine(c.mstrPATH, "INI", "NNS_MATE.xml"), SJIS)
        Assert.Contains("encoding=""shift_jis""", strText)
        Dim c2 As New clsCommDB.mclsCommDB With {.mstrPATH = c.mstrPATH}
        Assert.True(c2.pfc共通開始())
        Assert.Equal("7", c2.Xml初期設定.Xml担当者)
        Assert.Equal("/tmp/テスト", c2.Xml初期設定.XmlCSV_WRITE_PATHLast)
    End Sub

    <Fact>
    Public Sub Wrong_password_gives_False()
        Dim c As New clsCommDB.mclsCommDB
        c.Xml初期設定.Xmlオラクル = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=wrong"
        Assert.False(c.pfcDBOpen())
    End Sub

    <Fact>
    Public Sub Messages_and_sysdate()
        Dim c = OpenCommDB()
        Assert.True(c.FncGET_MSG(87, 87))
        Assert.Equal("未登録", c.mstrMsg_1)
        Assert.True(c.FncGET_MSG(15, 17))
        Assert.Equal("該当データがありません。", c.mstrMsg_1)
        Assert.False(c.FncGET_MSG(99, 99))
        Assert.True(c.pfcGetSysdate())
        Assert.Equal(CInt(Now.ToString("yyyyMMdd")), c.mintSYSDATE)
        c.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub CSV_lines_overwrite_and_append_in_ShiftJIS()
        Dim c As New clsCommDB.mclsCommDB
        c.mstrCSV_Write_File_Name = Path.Combine(NewAppDir(), "out.csv")
        Assert.True(c.pfcCSV_Write_Item("SK2146", False, "売上日報(SK2146)" & vbCrLf))
        Assert.True(c.pfcCSV_Write_Item("SK2146", True, "店舗,名称,"))
        Assert.Equal("売上日報(SK2146)" & vbCrLf & "店舗,名称," & vbCrLf, File.ReadAllText(c.mstrCSV_Write_File_Name, SJIS))
        Assert.Equal(SJIS.GetBytes("売"), File.ReadAllBytes(c.mstrCSV_Write_File_Name).Take(2).ToArray())
        Assert.True(c.pfcCSV_Write_Item("SK2146", False, "A"))
        Assert.Equal("A" & vbCrLf, File.ReadAllText(c.mstrCSV_Write_File_Name))
        c.mstrCSV_Write_File_Name = "/nonexistent/dir/x.csv"
        Assert.False(c.pfcCSV_Write_Item("SK2146", False, "A"))
    End Sub

End Class
