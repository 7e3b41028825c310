Imports System.IO

''' <summary>The common object's error paths: settings file, database, messages, CSV writing.</summary>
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
    Public Sub Wrong_password_gives_False_missing_message_gives_False()
        Dim c As New clsCommDB.mclsCommDB
        c.Xml初期設定.Xmlオラクル = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=wrong"
        Assert.False(c.pfcDBOpen())
        c.Xml初期設定.Xmlオラクル = "Host=localhost;Port=5432;Database=nnsmate;Username=nns;Password=nns"
        Assert.True(c.pfcDBOpen())
        Assert.False(c.FncGET_MSG(99, 99))
        c.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub CSV_overwrites_when_not_appending_and_fails_on_a_bad_folder()
        Dim c As New clsCommDB.mclsCommDB
        c.mstrCSV_Write_File_Name = Path.GetTempFileName()
        Assert.True(c.pfcCSV_Write_Item("SK2146", True, "店舗,名称,"))
        Assert.True(c.pfcCSV_Write_Item("SK2146", False, "A"))
        Assert.Equal("A" & vbCrLf, File.ReadAllText(c.mstrCSV_Write_File_Name))
        c.mstrCSV_Write_File_Name = "/nonexistent/dir/x.csv"
        Assert.False(c.pfcCSV_Write_Item("SK2146", False, "A"))
    End Sub

End Class
