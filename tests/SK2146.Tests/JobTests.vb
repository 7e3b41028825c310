Imports System.Reflection
Imports Frmプリント範囲
Imports SK2146

''' <summary>
''' Each job as a user runs it: the program started, keys pressed on the print-range form, and the
''' dialogs answered.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test writes its CSV, spool and PDF files
    ''' into its own folder.
    ''' </summary>
    Private ReadOnly mstrTemp As String = IO.Path.Combine(IO.Path.GetTempPath(), "sk2146-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Load inserts the rows only on its first call in the process, so calling it from every
        ' test's constructor is cheap.
        TestData.Load()
        IO.Directory.CreateDirectory(mstrTemp)
        ' Each test starts without the definition file, so the program writes a fresh one on
        ' start; the first test checks that it exists again after a run.
        If IO.File.Exists(ProgramRun.DefinitionFile) Then IO.File.Delete(ProgramRun.DefinitionFile)
    End Sub

    ''' <summary>
    ''' The default is the day that holds TestData's sales lines (C_日); other strings test the date
    ''' checks and the no-data path.
    ''' </summary>
    Private Shared Sub Day(ByVal f As mFrmプリント範囲, Optional ByVal strDay As String = "2030/10/15")
        f.txt日付From.Text = strDay
    End Sub

    ''' <summary>Runs the program with the steps; each step acts on the print-range form.</summary>
    Private Shared Function Run(ByVal ParamArray acts() As Action(Of mFrmプリント範囲)) As ProgramRun
        Dim r As New ProgramRun
        r.Run(acts)
        Return r
    End Function

    ''' <summary>
    ''' Appends F8 (CSV output) to the steps, answers the save dialog with out.csv in this test's
    ''' folder, then reads the file as Shift_JIS and drops blank lines.
    ''' </summary>
    Private Function Csv(ByVal ParamArray acts() As Action(Of mFrmプリント範囲)) As String()
        Dim r As New ProgramRun With {.SaveAs = IO.Path.Combine(mstrTemp, "out.csv")}
        r.Run(acts.Concat({Sub(f As mFrmプリント範囲) ProgramRun.Press(f, 8)}).ToArray())
        Return IO.File.ReadAllLines(r.SaveAs, Text.Encoding.GetEncoding("Shift_JIS")).Where(Function(l) l <> "").ToArray()
    End Function

    <Fact>
    Public Sub Start_ShowsPanelsAndEntries_F1WritesOperatorBack()
        Dim strSeen As String = ""
        ' The operator is set to 1 for this test only; the step sets it to 42, and the closing F1
        ' must write 42 back to the settings file before WithField restores the file.
        Settings.WithField(ProgramRun.SettingsFile, "Xml担当者", "1",
            Sub()
                Run(Sub(f)
                        ' A range box whose Parent is Nothing counts as not being on the form, so
                        ' the booleans show which From/To boxes the definition laid out.
                        strSeen = String.Join("|", f.Text, f.CntHP.mcntHP_NAME(0), f.CntHP.mcntHP_NAME(1), f.CntHP.mcntHP_NAME(2), f.CntHP.mcntHP_NAME(8),
                                              (f.txt店舗To.Parent IsNot Nothing), f.txt日付From.Text, (f.txt日付To.Parent IsNot Nothing), (f.txt部門To.Parent IsNot Nothing), (f.txtメーカーTo.Parent IsNot Nothing), (f.txt大分類From.Parent IsNot Nothing))
                        f.glngIni担当者 = 42
                    End Sub)
                Assert.Equal("42", Settings.Field(ProgramRun.SettingsFile, "Xml担当者"))
            End Sub)
        ' Store, department and maker ranges have a To box and the date has only From, filled with
        ' today. The 大分類 box is absent, and the operator 1 shows as 00001.
        Assert.Equal("SK2146商品アイテム別売上日報|商品アイテム別売上日報|NNS_MATE|Ver 1.00|00001|True|" & Today.ToString("yyyy/MM/dd") & "|False|True|True|False", strSeen)
        Assert.True(IO.File.Exists(ProgramRun.DefinitionFile))
        ' After a start against the test database, the module fields gint期首 and gint締日 hold 4 and
        ' 31.
        Assert.Equal({4, 31}, {gint期首, gint締日})
    End Sub

    <Fact>
    Public Sub Start_UnreadableDefinitionFile_ShowsMessage90()
        ' Well-formed XML that lacks the definition's other elements: the start must show message
        ' 90, which the runner collects from the message box.
        IO.File.WriteAllText(ProgramRun.DefinitionFile, "<XmlData><Xml名称>x</Xml名称></XmlData>")
        Dim r = Run()
        Assert.Contains(Settings.Msg(90), r.Messages)
    End Sub

    <Fact>
    Public Sub F8_WritesCsvOfTheDayAndRemembersTheFolder()
        Dim strLines() As String = Nothing
        Settings.WithField(ProgramRun.SettingsFile, "XmlCSV_WRITE_PATHLast", "/tmp",
            Sub()
                ' The remembered CSV folder is /tmp beforehand, so finding this test's folder
                ' afterwards shows the folder chosen in the save dialog is written back.
                strLines = Csv(Sub(f) Day(f))
                Assert.Equal(mstrTemp, Settings.Field(ProgramRun.SettingsFile, "XmlCSV_WRITE_PATHLast"))
            End Sub)
        ' Only the report day's lines appear, not the next day's. 粗利率 is (売上額 − 下代) / 売上額: (1000 −
        ' 500) / 1000 = 50 and (3000 − 2700) / 3000 = 10. A line with 0 売上額 gets an empty rate.
        ' JAN …099 has no product master, so its name is empty. 在庫日数 is 10 for シャツＡ and 0 for the
        ' others.
        Assert.Equal({"商品アイテム別売上日報(SK2146)",
                      "店舗,店舗名称,商品,商品名称,アイテム,アイテム,ブランド,ブランド,品番,サイズ,サイズ,カラー,カラー,数量,上代,売上額,下代,粗利率,在庫日数,",
                      "1,本店,4900000000011,シャツＡ,10,シャツ,100,ブランドＡ,H-01,2,Ｍ,1,レッド,1,1200,1000,500,50,10,",
                      "1,本店,4900000000011,シャツＡ,10,シャツ,100,ブランドＡ,H-01,2,Ｍ,1,レッド,3,3600,3000,2700,10,10,",
                      "1,本店,4900000000028,パンツＢ,20,パンツ,200,ブランドＢ,H-01,2,Ｍ,1,レッド,0,0,0,0,,0,",
                      "2,駅前店,4900000000011,シャツＡ,10,シャツ,100,ブランドＡ,H-01,2,Ｍ,1,レッド,2,2400,2000,1000,50,10,",
                      "2,駅前店,4900000000099,,20,パンツ,200,ブランドＢ,H-01,2,Ｍ,1,レッド,1,800,600,300,50,0,",
                      "3,郊外店,4900000000028,パンツＢ,20,パンツ,200,ブランドＢ,H-01,2,Ｍ,1,レッド,1,1000,1000,400,60,0,"}, strLines)
    End Sub

    <Fact>
    Public Sub F8_WithoutCostDisplay_DropsCostAndMarginColumns_StoreAndItemRange()
        Dim strLines() As String = Nothing
        ' With 下代表示 0, the 下代 and 粗利率 columns disappear from both the header and the rows.
        Settings.WithField(ProgramRun.SettingsFile, "Xml下代表示", "0",
            Sub() strLines = Csv(Sub(f)
                                                     Day(f)
                                                     ' Store 1's パンツＢ line is in department 20 but
                                                     ' outside stores 2–3, so only two lines remain.
                                                     f.txt店舗From.Text = "2" : f.txt店舗To.Text = "3"
                                                     f.txt部門From.Text = "20" : f.txt部門To.Text = "20"
                                                 End Sub))
        Assert.Equal("店舗,店舗名称,商品,商品名称,アイテム,アイテム,ブランド,ブランド,品番,サイズ,サイズ,カラー,カラー,数量,上代,売上額,在庫日数,", strLines(1))
        Assert.Equal({"2,駅前店,4900000000099,,20,パンツ,200,ブランドＢ,H-01,2,Ｍ,1,レッド,1,800,600,0,",
                      "3,郊外店,4900000000028,パンツＢ,20,パンツ,200,ブランドＢ,H-01,2,Ｍ,1,レッド,1,1000,1000,0,"}, strLines.Skip(2).ToArray())
    End Sub

    <Fact>
    Public Sub F8_Cancelled_ShowsMessage21AndWritesNothing()
        Dim strMsg As String = ""
        ' SaveAs stays Nothing, so the save dialog is cancelled; the panel then shows message 21
        ' and no file is written.
        Run(Sub(f)
                Day(f)
                ProgramRun.Press(f, 8)
                strMsg = f.CntFP.mcntFPstrMsg
            End Sub)
        Assert.Equal(Settings.Msg(21), strMsg)
    End Sub

    <Fact>
    Public Sub F5_BadEntryShowsMessage17_NothingFoundShowsMessage15()
        Dim strMsg As String = ""
        Dim r = Run(Sub(f)
                        ' An empty date fails the entry check, which shows message 17 on the
                        ' function-key panel without opening any dialog.
                        Day(f, "")
                        ProgramRun.Press(f, 5)
                        strMsg = f.CntFP.mcntFPstrMsg
                    End Sub,
                    Sub(f)
                        ' A valid day with no sales: message 15 must be the only message box, and
                        ' no preview may open.
                        Day(f, "2030/01/01")
                        ProgramRun.Press(f, 5)
                    End Sub)
        Assert.Equal(Settings.Msg(17), strMsg)
        Assert.Equal({Settings.Msg(15)}, r.Messages)
        Assert.Null(r.Preview)
    End Sub

    <Fact>
    Public Sub F3_PutsEntriesBack()
        Dim strSeen As String = ""
        Run(Sub(f)
                ' Three entries are changed and then F3 is pressed; the result must equal what a
                ' fresh start shows (captured by the second run): store From 0 and today's date.
                f.txt店舗From.Text = "5"
                Day(f, "2030/10/15")
                f.txtメーカーTo.Text = "7"
                ProgramRun.Press(f, 3)
                strSeen = String.Join("|", f.txt店舗From.Text, f.txt日付From.Text, f.txtメーカーTo.Text)
            End Sub)
        Dim strInit As String = ""
        Run(Sub(f) strInit = String.Join("|", f.txt店舗From.Text, f.txt日付From.Text, f.txtメーカーTo.Text))
        Assert.Equal(strInit, strSeen)
        Assert.StartsWith("0|" & Today.ToString("yyyy/MM/dd"), strSeen)
    End Sub

    <Fact>
    Public Sub ShiftF1_ChangesOperatorWhenKnown()
        Dim strSeen As String = ""
        Settings.WithField(ProgramRun.SettingsFile, "Xml担当者", "1",
            Sub()
                ' TestData has no operator 99, so the first Shift+F1 (13) keeps 00001 and shows
                ' message 87. With code 42 the second press switches the header to 00042 and saves
                ' 42 in the settings.
                Dim r As New ProgramRun With {.Code = "99"}
                r.Steps.Enqueue(Sub(f)
                                    ProgramRun.Press(f, 13)
                                    strSeen = f.CntHP.mcntHP_NAME(8) & "|" & f.CntFP.mcntFPstrMsg
                                    r.Code = "42"
                                    ProgramRun.Press(f, 13)
                                    strSeen &= "|" & f.CntHP.mcntHP_NAME(8)
                                End Sub)
                r.Run()
                Assert.Equal("42", Settings.Field(ProgramRun.SettingsFile, "Xml担当者"))
            End Sub)
        Assert.Equal("00001|" & Settings.Msg(87) & "|00042", strSeen)
    End Sub

    <Fact>
    Public Sub CommandOption_PicksRadioGroup2Option()
        Run()
        ' Edits the definition that the first run wrote, changing the 期間指定 line's 0 to 1, and
        ' saves it back in the Shift_JIS the program reads.
        Dim strDef = Settings.Read(ProgramRun.DefinitionFile).Replace("　Dummy,0,期間指定    ,220,114", "　Dummy,1,期間指定    ,220,114")
        IO.File.WriteAllText(ProgramRun.DefinitionFile, strDef, Text.Encoding.GetEncoding("Shift_JIS"))
        Dim blnChk(2) As Boolean
        Run(Sub(f)
                ' The runner's own command line is not a number: option 6.
                blnChk(0) = f.gudtラジオボックス項目Data(2).mblnchkNm6_Chk
                ' Calls the host form's private command-line steps with argument 3, as a start
                ' with that argument would. Option 6 is cleared first, so ending with 3 set and 6
                ' still clear shows the argument picked option 3.
                Dim host = Application.OpenForms.OfType(Of mFrmSK2146)().First()
                f.gudtラジオボックス項目Data(2).mblnchkNm6_Chk = False
                host.GetType().GetMethod("subＣｏｍｍａｎｄ項目定義変換処理", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(host, {New String() {"3"}})
                host.GetType().GetMethod("subCommand_処理", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(host, Nothing)
                blnChk(1) = f.gudtラジオボックス項目Data(2).mblnchkNm3_Chk
                blnChk(2) = f.gudtラジオボックス項目Data(2).mblnchkNm6_Chk
            End Sub)
        Assert.Equal({True, True, False}, blnChk)
    End Sub

    <Fact>
    Public Sub SingleStore_FixesTheStore()
        Dim strSeen As String = ""
        Dim strLines() As String = Nothing
        ' With 処理店舗 2, the store From box is fixed at 2 and disabled, the To box is absent, and
        ' the CSV holds only store 2's two lines.
        Settings.WithField(ProgramRun.SettingsFile, "Xml処理店舗", "2",
            Sub() strLines = Csv(Sub(f)
                                                     strSeen = f.txt店舗From.Text & "|" & f.txt店舗From.Enabled & "|" & (f.txt店舗To.Parent IsNot Nothing)
                                                     Day(f)
                                                 End Sub))
        Assert.Equal("2|False|False", strSeen)
        Assert.Equal(2, strLines.Skip(2).Count())
        Assert.All(strLines.Skip(2), Sub(l) Assert.StartsWith("2,駅前店,", l))
    End Sub

    <Fact>
    Public Sub NameLookups_GiveNameElseMessage87()
        Dim strSeen As String = ""
        ' Unknown codes must give message 87's text instead of a name: store 9, department 99,
        ' maker 1, and JAN 1.
        Run(Sub(f) strSeen = String.Join("|", gFnc店舗名称取得(2), gFnc店舗名称取得(9), gFnc部門名称取得(10), gFnc部門名称取得(99),
                                         gFncﾒｰｶｰ名称取得(200), gFncﾒｰｶｰ名称取得(1), gFnc商品名称取得(99999, 4900000000028), gFnc商品名称取得(1, 1)))
        Dim m = Settings.Msg(87)
        Assert.Equal(String.Join("|", "駅前店", m, "シャツ", m, "ブランドＢ", m, "パンツＢ", m), strSeen)
    End Sub

    ''' <summary>Report lines with runs of spaces made one, for comparing.</summary>
    Private Shared Function Lines(ByVal strText As String) As String()
        ' Splits on line feeds and form feeds, trims each line and collapses runs of spaces, so
        ' column alignment in the report does not affect the comparisons.
        Return strText.Split(ChrW(10), ChrW(12)).Select(Function(l) Text.RegularExpressions.Regex.Replace(l.Trim(), " +", " ")).ToArray()
    End Function

    <Fact>
    Public Sub F5_PreviewsTheDayGroupedWithRatesFromTotals()
        Dim preview As Action(Of mFrmプリント範囲) = Sub(f)
                                                       Day(f)
                                                       ProgramRun.Press(f, 5)
                                                   End Sub
        Dim r = Run(preview)
        Dim strLines = Lines(r.Preview)
        Assert.Contains(strLines, Function(l) l.Contains("対象日付: 2030/10/15"))
        ' Item 10's total rate comes from its totals, (4,000 − 3,200) / 4,000 = 20, not from the
        ' lines' 50 and 10. The zero-sale line and its item total show no rate.
        Assert.Equal({"【店舗】 1 本店", "【アイテム】 10 シャツ",
                      "4900000000011 シャツＡ シャツ ブランドＡ H-01 Ｍ レッド 1 1,200 1,000 500 50 10",
                      "4900000000011 シャツＡ シャツ ブランドＡ H-01 Ｍ レッド 3 3,600 3,000 2,700 10 10",
                      "＊アイテム計＊ 4 4,800 4,000 3,200 20", "【アイテム】 20 パンツ",
                      "4900000000028 パンツＢ パンツ ブランドＢ H-01 Ｍ レッド 0 0 0 0",
                      "＊アイテム計＊ 0 0 0 0", "＊＊店舗計＊＊ 4 4,800 4,000 3,200 20"},
                     strLines.SkipWhile(Function(l) l <> "【店舗】 1 本店").Where(Function(l) Not l.StartsWith("---")).Take(9).ToArray())
        ' Store 2: (2,600 − 1,300) / 2,600 = 50; store 3: (1,000 − 400) / 1,000 = 60.
        Assert.Contains("＊＊店舗計＊＊ 3 3,200 2,600 1,300 50", strLines)
        Assert.Contains("＊＊店舗計＊＊ 1 1,000 1,000 400 60", strLines)
        ' The next day's line (5,000 sales) must stay out of the report.
        Assert.DoesNotContain(strLines, Function(l) l.Contains("5,000"))
        ' 下代表示 0: cost and rate columns hidden, the store totals' rate too
        Settings.WithField(ProgramRun.SettingsFile, "Xml下代表示", "0",
            Sub() r = Run(preview))
        Assert.Contains("＊＊店舗計＊＊ 4 4,800 4,000", Lines(r.Preview))
    End Sub

    <Fact>
    Public Sub F6_PrintsOnTheDefaultPrinter()
        Dim strMsg As String = ""
        ' PRINTER_SPOOL sends printer output into this test's folder, where the default printer's
        ' output is read from Default.txt.
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", mstrTemp)
        Run(Sub(f)
                Day(f)
                ProgramRun.Press(f, 6)
                strMsg = f.CntFP.mcntFPstrMsg
            End Sub)
        Assert.Equal(Settings.Msg(25), strMsg)
        Assert.Contains("＊＊店舗計＊＊ 3 3,200 2,600 1,300 50", Lines(IO.File.ReadAllText(IO.Path.Combine(mstrTemp, "Default.txt"))))
    End Sub

    <Fact>
    Public Sub ShiftF5_SetsThePrinter_F6UsesIt_KeptOnRestart()
        Dim strSlot As String = ""
        Environment.SetEnvironmentVariable("PRINTER_SPOOL", mstrTemp)
        ' Shift+F5 (17) opens the settings dialog, which is answered with P1. F6 then writes
        ' P1.txt, and a second run shows P1 in header slot 11 because the definition file keeps
        ' it.
        Dim r As New ProgramRun With {.Printer = "P1"}
        r.Steps.Enqueue(Sub(f) ProgramRun.Press(f, 17))
        r.Steps.Enqueue(Sub(f)
                            Day(f)
                            ProgramRun.Press(f, 6)
                        End Sub)
        r.Run()
        Run(Sub(f) strSlot = f.CntHP.mcntHP_NAME(11))
        Assert.Equal("P1", Settings.Field(ProgramRun.DefinitionFile, "Xmlプリンター"))
        Assert.Equal("P1", strSlot)
        Assert.True(IO.File.Exists(IO.Path.Combine(mstrTemp, "P1.txt")))
    End Sub

    <Fact>
    Public Sub F7_CancelShowsMessage21_SaveWritesThePdf()
        Dim strMsg(1) As String
        Dim r As New ProgramRun
        ' The first F7 meets a save dialog with SaveAs Nothing (message 21); the second saves
        ' out.PDF (message 29), whose content must start with the PDF signature.
        r.Steps.Enqueue(Sub(f)
                            Day(f)
                            ProgramRun.Press(f, 7)
                            strMsg(0) = f.CntFP.mcntFPstrMsg
                            r.SaveAs = IO.Path.Combine(mstrTemp, "out.PDF")
                            ProgramRun.Press(f, 7)
                            strMsg(1) = f.CntFP.mcntFPstrMsg
                        End Sub)
        r.Run()
        Assert.Equal({Settings.Msg(21), Settings.Msg(29)}, strMsg)
        Assert.StartsWith("%PDF", IO.File.ReadAllText(r.SaveAs))
    End Sub

End Class
