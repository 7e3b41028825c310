Imports System.IO

''' <summary>The common object's error paths: settings file, database, messages, CSV writing.</summary>
Public Class CommDBTests

    <Fact>
    Public Sub MissingOrBadSettingsGiveFalse()
        ' A folder under temp that does not exist yet, so the first start finds no INI folder at
        ' all.
        Dim strDir = Path.Combine(Path.GetTempPath(), "sk2146t_" & Guid.NewGuid().ToString("N"))
        Assert.False(New clsCommDB.mclsCommDB With {.mstrPATH = strDir}.pfc共通開始())
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        ' The settings file now exists but is not well-formed XML, so the second False comes from
        ' its content rather than its absence.
        File.WriteAllText(Path.Combine(strDir, "INI", "NNS_MATE.xml"), "<bad")
        Assert.False(New clsCommDB.mclsCommDB With {.mstrPATH = strDir}.pfc共通開始())
    End Sub

    <Fact>
    Public Sub WrongPasswordGivesFalse_MissingMessageGivesFalse()
        Dim c As New clsCommDB.mclsCommDB
        ' A wrong password must give False, and the same object must still open afterwards once
        ' the connection string is corrected.
        c.Xml初期設定.Xmlオラクル = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=wrong"
        Assert.False(c.pfcDBOpen())
        c.Xml初期設定.Xmlオラクル = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=nns"
        Assert.True(c.pfcDBOpen())
        ' The message table is expected to have no entry for 99, 99, so the lookup gives False
        ' while the connection is open.
        Assert.False(c.FncGET_MSG(99, 99))
        c.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub CsvOverwritesWhenNotAppending_FailsOnABadFolder()
        Dim c As New clsCommDB.mclsCommDB
        c.mstrCSV_Write_File_Name = Path.GetTempFileName()
        ' The first call appends and the second does not, so the file ends up with only "A":
        ' writing without append replaces the whole file, header included.
        Assert.True(c.pfcCSV_Write_Item("SK2146", True, "店舗,名称,"))
        Assert.True(c.pfcCSV_Write_Item("SK2146", False, "A"))
        Assert.Equal("A" & vbCrLf, File.ReadAllText(c.mstrCSV_Write_File_Name))
        ' A path under a folder that does not exist must make the write return False, not throw.
        c.mstrCSV_Write_File_Name = "/nonexistent/dir/x.csv"
        Assert.False(c.pfcCSV_Write_Item("SK2146", False, "A"))
    End Sub

End Class
