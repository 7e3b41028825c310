' Runs an item-by-item daily sales report for one chosen date. Load opens or reuses the shared
' database connection, hands it to the lookup objects and dialog forms, copies the initial
' settings into globals, and reads the screen-definition XML into the global item, checkbox,
' radio, report-header and command arrays; a missing file is first written with defaults. Shown
' passes those arrays to the print-range dialog, sets up its header and function-key panels, and
' opens it modally. Every key press in that dialog comes back through gFrmプリント範囲_Out, which
' fetches rows through the monitor-detail form, rebuilds gdtbMain and then displays, prints,
' writes a PDF or writes a CSV. Load has to finish before Shown, because Shown reads the parsed
' title row and a run depends on the gdtbMain schema built in Load.
Imports NnsTextBox.NnsTextBox
Public Class mFrmSK2146
    ''' <summary>
    ''' True only when this form's Load opened the connection itself; FormClosed closes the
    ''' connection only in that case, so a connection that was already open when the form loaded
    ''' stays open.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Relative path of the screen definition; the read routine prefixes the startup folder, and
    ''' Shown passes the same relative path to the print-range dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\SK2146_商品アイテム別売上日報.xml"
    ''' <summary>
    ''' Absolute path built at read time; it is both the file deserialised and the file written when
    ''' defaults are created.
    ''' </summary>
    Private mstrXml画面定義_File As String

    ''' <summary>
    ''' One encoding serves both the reader and the writer, so a hand-edited definition file must
    ''' stay Shift_JIS or its Japanese labels will not round-trip.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Replaced as a whole by deserialisation, or filled field by field by subXML_NoFile; each
    ''' field holds one comma-separated row that subXml_to_項目Data splits.
    ''' </summary>
    Public mXml画面定義 As New XmlData
    ''' <summary>
    ''' Built once for XmlData; it maps each public string field of the structure to an XML element
    ''' of the same name.
    ''' </summary>
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of the last run: set from the monitor table, then overwritten with the sorted
    ''' gdtbMain count; the key handlers open a report or write a CSV only when it is above zero.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line text captured in Load before the definition is read, then split on commas
    ''' into at most five command slots.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' 終了
    ''' </summary>
    Private Const C_F終了 As Integer = 1
    ''' <summary>
    ''' 中止
    ''' </summary>
    Private Const C_F中止 As Integer = 3
    ''' <summary>
    ''' 印刷
    ''' </summary>
    Private Const C_F印刷 As Integer = 5
    ''' <summary>
    ''' 即印刷
    ''' </summary>
    Private Const C_F即印刷 As Integer = 6
    ''' <summary>
    ''' ＰＤＦ
    ''' </summary>
    Private Const C_FＰＤＦ As Integer = 7
    ''' <summary>
    ''' ＣＳＶ
    ''' </summary>
    Private Const C_FＣＳＶ As Integer = 8
    ''' <summary>
    ''' 実行
    ''' </summary>
    Private Const C_F実行 As Integer = 12
    ''' <summary>
    ''' 担当者
    ''' </summary>
    Private Const C_F担当 As Integer = 13
    ''' <summary>
    ''' 設定
    ''' </summary>
    Private Const C_F設定 As Integer = 17
    '-----------------------------------------------
    ' スプレッド項目定義体
    '-----------------------------------------------
    ''' <summary>
    ''' 店舗
    ''' </summary>
    Private Const C_店舗 As Integer = 1
    ''' <summary>
    ''' 年月
    ''' </summary>
    Private Const C_年月 As Integer = 2
    ''' <summary>
    ''' 日付
    ''' </summary>
    Private Const C_日付 As Integer = 3
    ''' <summary>
    ''' 大分類
    ''' </summary>
    Private Const C_大分 As Integer = 4
    ''' <summary>
    ''' 分類
    ''' </summary>
    Private Const C_分類 As Integer = 5
    ''' <summary>
    ''' 部門
    ''' </summary>
    Private Const C_部門 As Integer = 6
    ''' <summary>
    ''' 仕入先
    ''' </summary>
    Private Const C_仕入先 As Integer = 7
    ''' <summary>
    ''' メーカー
    ''' </summary>
    Private Const C_メーカー As Integer = 8
    ''' <summary>
    ''' 商品
    ''' </summary>
    Private Const C_商品 As Integer = 9
    ''' <summary>
    ''' 得意先
    ''' </summary>
    Private Const C_得意先 As Integer = 10
    ''' <summary>
    ''' 担当者
    ''' </summary>
    Private Const C_担当者 As Integer = 11
    ''' <summary>
    ''' 担当者変更
    ''' </summary>
    Private Const C_担当者変更 As Integer = 91
    ''' <summary>
    ''' クラス
    ''' </summary>
    Private Const C_クラス As Integer = 12
    ''' <summary>
    ''' 委託
    ''' </summary>
    Private Const C_委託 As Integer = 13
    ''' <summary>
    ''' レポート
    ''' </summary>
    Private Const C_レポート As Integer = 14
    ''' <summary>
    ''' レジ
    ''' </summary>
    Private Const C_レジ As Integer = 15
    ''' <summary>
    ''' 品番
    ''' </summary>
    Private Const C_品番 As Integer = 16
    ''' <summary>
    ''' カラー
    ''' </summary>
    Private Const C_カラー As Integer = 17
    ''' <summary>
    ''' サイズ
    ''' </summary>
    Private Const C_サイズ As Integer = 18
    ''' <summary>
    ''' 季節
    ''' </summary>
    Private Const C_季節 As Integer = 19
    ''' <summary>
    ''' Item indices 20 to 23 extend the 1 to 19 series above; every C_ item constant is the index
    ''' of its row in gudt項目Data, and the title row sits at index 0.
    ''' </summary>
    Private Const C_年月日 As Integer = 20
    Private Const C_年月日２ As Integer = 21
    Private Const C_年月日３ As Integer = 22
    Private Const C_年月日４ As Integer = 23
    ''' <summary>
    ''' Each F constant is twice its item index minus one and each T constant is twice the item
    ''' index, e.g. 部門 is item 6, so its F value is 11 and its T value is 12.
    ''' </summary>
    Private Const C_店舗F As Integer = 1
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_大分F As Integer = 7
    Private Const C_分類F As Integer = 9
    Private Const C_部門F As Integer = 11
    Private Const C_仕入先F As Integer = 13
    Private Const C_メーカーF As Integer = 15
    Private Const C_商品F As Integer = 17
    Private Const C_得意先F As Integer = 19
    Private Const C_担当者F As Integer = 21
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29
    Private Const C_品番F As Integer = 31
    Private Const C_カラーF As Integer = 33
    Private Const C_サイズF As Integer = 35
    Private Const C_季節F As Integer = 37
    Private Const C_年月日F As Integer = 39
    Private Const C_年月日２F As Integer = 41
    Private Const C_年月日３F As Integer = 43
    Private Const C_年月日４F As Integer = 45
    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_大分T As Integer = 8
    Private Const C_分類T As Integer = 10
    Private Const C_部門T As Integer = 12
    Private Const C_仕入先T As Integer = 14
    Private Const C_メーカーT As Integer = 16
    Private Const C_商品T As Integer = 18
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30
    Private Const C_品番T As Integer = 32
    Private Const C_カラーT As Integer = 34
    Private Const C_サイズT As Integer = 36
    Private Const C_季節T As Integer = 38
    Private Const C_年月日T As Integer = 40
    Private Const C_年月日２T As Integer = 42
    Private Const C_年月日３T As Integer = 44
    Private Const C_年月日４T As Integer = 46
    '-----------------------------------------------
    ' チェックボックス項目定義体
    '-----------------------------------------------
    Private Const C_チェック1 As Integer = 1
    ''' <summary>
    ''' Indices into gudtチェックボックス項目Data, one per Xmlチェック row.
    ''' </summary>
    Private Const C_チェック2 As Integer = 2
    '-----------------------------------------------
    ' ラジオボックス項目定義体
    '-----------------------------------------------
    Private Const C_ラジオ1 As Integer = 1
    ''' <summary>
    ''' C_ラジオ2 is the group that a number passed on the command line can preselect.
    ''' </summary>
    Private Const C_ラジオ2 As Integer = 2
    Private Const C_ラジオ3 As Integer = 3
    ''' <summary>
    ''' Indices into gudt帳票ヘッダー項目Data for header rows A to D; the CSV title line reads only row 1.
    ''' </summary>
    Private Const C_ヘッダー1 As Integer = 1
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4
    Private Const C_基本 As Integer = 0
    Private Const C_バラ As Integer = 1


    ''' <summary>
    ''' Writes the operator, operator level and last CSV folder back into the initial-settings
    ''' object, runs the common shutdown, closes the connection only if this form opened it, and
    ''' drops the global references to the lookup objects and dialog forms.
    ''' </summary>
    Private Sub mFrmSK2146_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '---------------------------------------
        'クラス終了処理
        '---------------------------------------
        With gobjCommDB
            ' Format with "0" turns the number into plain digits without separators, e.g. 125
            ' becomes "125".
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "0")
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
            ' This folder changes only after a CSV has been fully written, so a cancelled or
            ' failed write keeps the previous folder.
            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
            ' The three settings are assigned before the common shutdown call so that it runs with
            ' the current values.
            .psb共通終了()
        End With
        ' mblnDBOpen is False when Load found the shared connection already open, so that
        ' connection is left open for its owner.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' After these assignments the globals are Nothing, so any later access through them in
        ' this process would fail.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjMaker = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing

        '---------------------------------------------
        ' 他画面のクラス変数Nothing に
        '---------------------------------------------
        gFrmMs_Get = Nothing
        ' The dialog forms share this form's connection, so their references are dropped together
        ' with the lookup objects.
        gFrmプリント範囲 = Nothing
        gFrmモニター明細 = Nothing
    End Sub

    ''' <summary>
    ''' Prepares everything a run needs: application path, common start, database connection,
    ''' connection and common-object hand-off to every helper, system date, initial settings, screen
    ''' definition, system record and the empty main table.
    ''' </summary>
    Private Sub mFrmSK2146_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------------------------------------
        'パブリック変数の値設定
        '----------------------------------------
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath '実行ファイルフォルダPath
        ' The common object receives the path before pfc共通開始, which runs next.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '----------------------------------------
        ' コモンクラスの開始処理実行
        '----------------------------------------
        If Not gobjCommDB.pfc共通開始() Then
            ' End stops the whole process at once, so no later Load step and no FormClosed handler
            ' runs.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        '----------------------------------------
        ' DBオープン判定
        '----------------------------------------
        If mcnnMate.State = ConnectionState.Closed Then
            '------------------------------------
            ' DBオープンしてない場合オープン処理
            '------------------------------------
            If Not gobjCommDB.pfcDBOpen() Then
                ' Failing to connect also ends the process here, before any helper receives a
                ' connection.
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' The newly opened connection is copied into the shared mcnnMate variable, so a form
            ' loaded later finds it open and takes the reuse branch below.
            mcnnMate = gobjCommDB.mcnnMate '各クラスのDB設定用にpblicで保持
            mblnDBOpen = True 'オープン判定を真に設定
        Else
            '------------------------------------
            'DBオープンしてる場合DB設定合わせる
            '------------------------------------
            gobjCommDB.mcnnMate = mcnnMate 'DB番号設定
            ' Reuse branch: the common object adopts the open connection, and mblnDBOpen stays
            ' False so that FormClosed leaves the connection open.
            mblnDBOpen = False 'オープン判定を偽に設定
        End If

        ' Each lookup object gets the same connection; they must all be set before the system
        ' lookup at the end of Load and before any run.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjSname.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate           'DBオープン設定
        '---------------------------------------------
        ' 他クラスへDB設定渡し
        '---------------------------------------------
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        ' The monitor-detail form names its connection field gcnnMate rather than mcnnMate.
        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate   'DBオープン設定
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate '各クラスのDB設定用にpblicで保持

        ' Lookup objects and the print-range dialog also share the one common object, so its
        ' message text and CSV dialog state are the same instance everywhere.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB


        '-----------------------------------
        'システム日付取得
        '-----------------------------------
        gobjCommDB.pfcGetSysdate()
        ' Start date and time come from the database's system date as read by pfcGetSysdate, not
        ' from the local clock.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '-----------------------------------
        ' 初期設定XML値をパブリック変数へセット
        '-----------------------------------
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Later code reads these globals rather than the settings object, e.g. 処理店舗 decides
        ' between store ranges, 下代表示 decides the cost columns, and the CSV paths seed the file
        ' dialog.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH           '処理中
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast   '処理中
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last           '処理中
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast '処理中
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last         '処理中
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH                 '処理中
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH                     '処理中
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        ' Command() returns the whole command-line argument string; it has to be stored before
        ' subXml_画面定義_Read, whose parser splits it into the command slots.
        mstrCommand = Command()
        ' On a read or parse failure this calls Me.Close during Load, and Shown then detects that
        ' the title row was never filled.
        subXml_画面定義_Read()

        ' Clears the system record buffer, keys it by company and fetches it; element 0 then
        ' provides the period start and the closing day.
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME
        End With

        ' Builds the empty gdtbMain schema once; each run later clears and refills it.
        subMainDataTable_Set() '書出し用データセット作成

    End Sub

    ''' <summary>
    ''' Raised by the print-range dialog when it is shown; 99999 is the all-stores setting, so for a
    ''' fixed store the store item's ToTxtFlag is zeroed and the date box is selected instead.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()
        '------------------------------------
        'シート選択前処理（個別店舗）
        '------------------------------------
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt日付From.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' The whole working life of this form runs inside this handler: it validates the definition,
    ''' wires and configures the print-range dialog, applies defaults and the command option, shows
    ''' the dialog modally, and closes this form once the dialog returns.
    ''' </summary>
    Private Sub FrmSK2146_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer
        ' Mono は Load 中の Close (画面定義エラー) を無効のフォームで無視し、Shown も起こす
        If gudt項目Data(0).mstrMemo1 Is Nothing Then
            Me.Enabled = True
            Me.Close()
            Exit Sub
        End If
        With gFrmプリント範囲

            ' The dialog raises this event with a function-key code, which the handler dispatches
            ' by Select Case.
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            '------------------------------------------
            ' イベント追加
            '------------------------------------------
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo

            '---------------------------
            '項目定義Xml画面定義場所設定
            '---------------------------
            .mstr画面定義_File = mstr画面定義_File

            '-------------------------------
            'プリント範囲へコマンド定義渡し
            '-------------------------------
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            '-------------------------------
            'プリント範囲へ項目定義渡し
            '-------------------------------
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' TrimEnd strips the padding of the fixed-width Memo1 field; for the window text every
            ' full-width and half-width space is then removed as well, so "商品アイテム別売上日報   " becomes
            ' "商品アイテム別売上日報" after gstrPGMID.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            '---------------------------------------------
            ' プリント範囲ヘッダーパネル項目初期化処理実行
            '---------------------------------------------
            .CntHP.mcntHP_Init()
            '----------------------------------------------------
            ' プリント範囲ヘッダーパネルタイトル値編集
            '----------------------------------------------------

            .CntHP.mcntHP_NAME(0) = gHeaderTitle            ' タイトル
            ' Header slots 0 to 8 hold title, run label, version and three caption/value pairs;
            ' slot 11 gets the printer name only when the definition names one.
            .CntHP.mcntHP_NAME(1) = gstrName                ' 実行表示
            .CntHP.mcntHP_NAME(2) = gstrVER                 ' Ｖｅｒ
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" drops leading zeros but still shows a zero value as "0".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' プリント範囲ヘッダーパネル値設定処理実行
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                gFrmプリント範囲.CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            '--------------------------------------------------------------
            ' ファンクションパネル項目初期化処理実行（プリント範囲モジュール）
            '--------------------------------------------------------------

            .CntFP.mcntFP_Init()

            '--------------------------------------------------
            '基本表示項目名称設定
            '--------------------------------------------------
            .CntFP.mcntFPintF_FUNC(0) = True
            '---------------------------------------------------------------------------------
            ' プリント範囲ファンクションパネルパネルボタン使用、非使用設定
            '---------------------------------------------------------------------------------
            'F1 終了
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            ' Each key entry sets four things: enabled flag, key caption, button text and
            ' back/fore colours; index C_F終了 is 1, matching the F1 caption.
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            ' F3 中止
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            ' The panel marks 中止 as disabled here, but the Fkey flags set further down switch it
            ' on anyway.
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            ' F5 表示
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            ' F6 即印刷
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            ' F7 ＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            ' F8 ＣＳＶ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            ' F13　担当者
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            ' Keys 13 and 17 reuse the captions "F1 " and "F5 " with a trailing space, and both
            ' start disabled on the panel.
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            ' F17 設定
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' The function-key flags 1 to 24 are copied from the panel.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next

            ' Display mode 1 is used after button settings change; elsewhere mode 5 follows a
            ' message change and mode 6 a progress-bar change.
            .CntFP.cntsubFP_Disp(1)

            '------------------------------------
            'フォーカス＝担当コードで開始
            '------------------------------------
            .mblnChk_Cancel = False
            ' Reformats the operator with five fixed digits, e.g. 12 becomes "00012", replacing
            ' the "####0" text set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()
            ' All eight handled keys are then switched on regardless of the panel flags above, so
            ' 中止, 担当 and 設定 also end up True before subFkey_Function applies them.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True


            .subFkey_Function()

            ' These defaults are written into the shared arrays after hand-off: both boxes of
            ' checkbox group 1 on, option 2 of radio group 1 and option 1 of radio group 3;
            ' checkbox group 2 keeps its definition values.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm2_Chk = True
            .gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True
            ' Runs after the defaults, so a command-line option can still mark an option of radio
            ' group 2.
            subCommand_処理()
            ' ShowDialog blocks until the dialog closes; every function key is handled inside it
            ' through the Out event, and this form closes right after.
            .ShowDialog()
            Me.Enabled = True   '無効のままでは Mono で閉じられない
            Me.Close()
        End With
    End Sub


    ''' <summary>
    ''' Selects an option of radio group 2 from the first command argument, but only when that
    ''' group's definition flag is 1; the default definition has 0 there, so with that file nothing
    ''' changes.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            Dim RBIndex As Integer = C_ラジオ2
            If .gudtラジオボックス項目Data(RBIndex).mintFlag = 1 Then   '001 2008/12/17
                ' An empty argument also takes this branch, because VB treats an empty string as
                ' equal to Nothing; Split of an empty command line leaves "" in slot 1, so option
                ' 6 is marked.
                If gudtCommandData(1).mstrConnand = Nothing Then   '202 2010/08/24
                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm6_Chk = True   '700 2014/06/12 ***
                Else
                    If IsNumeric(gudtCommandData(1).mstrConnand) = False Then   '202 2010/08/24
                        .gudtラジオボックス項目Data(RBIndex).mblnchkNm6_Chk = True   '700 2014/06/12 ***
                    Else
                        If CType(gudtCommandData(1).mstrConnand, Integer) = 0 Then   '202 2010/08/24
                            .gudtラジオボックス項目Data(RBIndex).mblnchkNm6_Chk = True   '700 2014/06/12 ***
                        Else
                            ' Values 1 to 5 mark the matching option, and 6 or any other number
                            ' marks option 6, e.g. "3" marks option 3 and "9" marks option 6; text
                            ' that is not numeric and zero were already routed to option 6.
                            Select Case CType(gudtCommandData(1).mstrConnand, Integer)
                                Case 1
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm1_Chk = True
                                Case 2
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm2_Chk = True
                                Case 3
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm3_Chk = True
                                Case 4
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm4_Chk = True
                                Case 5
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm5_Chk = True
                                Case 6
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm6_Chk = True   '700 2014/06/12 ***
                                Case Else
                                    .gudtラジオボックス項目Data(RBIndex).mblnchkNm6_Chk = True   '700 2014/06/12 ***
                            End Select
                        End If
                    End If
                End If
            End If

        End With
    End Sub

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Reads the definition file when it exists and parses it; otherwise it writes the defaults to
    ''' that path and parses those.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        ' gstrAPL_PATH is set at the start of Load, before this runs.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then '画面定義XMLあり
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserialize returns Object, which is unboxed into the XmlData structure field.
                mXml画面定義 = serializer.Deserialize(sr)
                sr.Close()

                ' Parsing runs inside the Try, so a row with too few fields or a non-numeric value
                ' in a numeric field also ends up in the Catch below.
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                ' If the failure came after the earlier Close, closing the reader again has no
                ' further effect.
                sr.Close()   ' ファイルをクローズ
                ' Closing during Load relies on Shown's check of the title row to finish the
                ' shutdown.
                Me.Close()   '06/15
                Exit Sub
            End Try
        Else
            '------------------------------------------
            ' 項目定義XML が無い場合
            ' 既定値でファイル作成
            '------------------------------------------
            subXML_NoFile()
            ' The defaults are parsed from the in-memory values just written, not read back from
            ' the file.
            subXml_to_項目Data()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Fills every row with built-in defaults and writes them to the definition path, creating or
    ''' overwriting the file, so the next start finds it.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Xml名称 is only a legend that names each comma position of the item rows; the parser never
        ' reads it.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' Item-row layout by field: 0 is ignored, 1 label, 2 flag, 3 key, 4 and 5 position, 6
        ' index, 7 tab stop, 8 home, 9 order, 10 note flag, 11 note text, 12 ToTxtFlag, 13 and 14
        ' From and To, 15 max bytes, 16 copy flag, 17 and 18 memos; in this title row, Memo1 is
        ' the report title.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,商品アイテム別売上日報                                     ,                  ,"
        ' Traced through the parser: flag "0001" gives 1, key 3, position 220 by 125, ToTxtFlag 1
        ' because the flag is 1, From 0, To 99999 and max bytes 5.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0125,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0175,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0001,001,0220,0175,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0400,0000,0000,0007,00000,0000,大分類                ,000000000,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0000,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,アイテム*:  　 ,0001,006,0220,0225,0003,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0001,008,0220,0275,0004,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0000,019,0220,0390,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' 品番 has an empty From and a To of letters, which CLng could not convert; this is why the
        ' parser keeps both limits as trimmed text for this row only.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0340,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0308,0000,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"

        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        ' Xml チェックボックス項目定義体

        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Checkbox layout: field 1 flag, 2 group caption, 3 to 6 position and size, then six
        ' groups of flag, X, Y and label from field 7; in group 1 the first box is flagged 1 and
        ' the second 0.
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        ' Xml ラジオボックス定義体

        mXml画面定義.Xmlラジオ1 = "　Dummy,0,集計単位　　,220,480,590,062,1,152,024,アイテム別,1,388,024,ブランド別,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio groups 2 and 3 carry the same six period options, and their field-1 flag is 0; the
        ' leading full-width space only affects field 0, which the parser ignores.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' Xml 帳票定義体

        mXml画面定義.Xml帳票ヘッダーA = "Dummy,商品,商品名称,アイテム,ブランド,品番,サイズ,カラー,数量,上代,売上額,下代,粗利率,在庫日数,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ｱｲﾃﾑ,ｱｲﾃﾑ名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' An empty printer leaves header slot 11 unset in Shown and makes gstrPrinterNm empty.
        mXml画面定義.Xmlプリンター = ""
        'Xml 内容をXMLファイルに書き込み
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        sw.Close()   ' ファイルをクローズ

    End Sub

    ''' <summary>
    ''' Splits each definition row on commas and dispatches it to the converter for its array and
    ''' index; the command-line slots are filled last.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '---------------------------------------
        'value値セットデータをgudt項目Dataへセット
        '---------------------------------------
        gudt項目Data(0).mintHome = 14
        Dim strData() As String


        ' タイトル行
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)
        ' 店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, C_店舗)
        ' 年月
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, C_年月)
        ' 日付
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, C_日付)
        ' 大分類
        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, C_大分)
        ' 分類
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, C_分類)
        ' 部門
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, C_部門)
        ' 仕入先
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, C_仕入先)
        ' メーカー
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, C_メーカー)
        ' 商品
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, C_商品)
        ' 得意先
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, C_得意先)
        ' 担当者
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, C_担当者)
        ' クラス
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, C_クラス)
        ' 委託
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, C_委託)
        ' レポート
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, C_レポート)
        ' レジ
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, C_レジ)
        ' 品番
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, C_品番)
        ' カラー
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, C_カラー)
        ' サイズ
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, C_サイズ)
        ' シーズン
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, C_季節)

        ' 年月日  
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, C_年月日)
        ' 年月日  
        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, C_年月日２)
        ' 年月日  
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, C_年月日３)
        ' 年月日  
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, C_年月日４)


        ' チェックボックス
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Each checkbox and radio row must have at least 31 fields, because the converters index
        ' up to field 30.
        subチェックボックス定義変換処理(strData, C_チェック1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, C_チェック2)

        ' ラジオボックス

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ3)

        '帳票ヘッダー項目
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        ' Published globally so other forms can use the printer name from the definition.
        gstrPrinterNm = mXml画面定義.Xmlプリンター
        ' コマンドオプション用項目
        strData = Split(mstrCommand, ",")

        ' Split of an empty command line yields one empty element, so slot 1 receives "" and slots
        ' 2 to 5 are left as they were.
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    '紐付け注意
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal Index As Integer)
        ' Layout: flag, group name, X, Y, width, height from field 1, then six groups of flag, X,
        ' Y and label from field 7; the string needs at least 31 fields or indexing throws.
        'Dummy,0,プリント店舗       ,220,430,590,062,0,152,024,　　　　　　　　,000,388,024,　　　　　　　　,000,588,024,　　　　　　　,000,788,024,　　　　　　　　,000,588,024,　　　　　　　　,000,788,024,　　　　　　　　,
        gudtチェックボックス項目Data(Index).mintFlag = strData(1)
        ' Values are assigned by implicit conversion, so numeric text such as "0220" becomes 220
        ' and a flag "1" or "0" converts to the member's type.
        gudtチェックボックス項目Data(Index).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(Index).mintLocationX = strData(3)
        gudtチェックボックス項目Data(Index).mintLocationY = strData(4)
        gudtチェックボックス項目Data(Index).mintSizeWidth = strData(5)
        gudtチェックボックス項目Data(Index).mintSizeHeight = strData(6)
        gudtチェックボックス項目Data(Index).mblnchkNm1Flag = strData(7)
        gudtチェックボックス項目Data(Index).mintchkNm1_X = strData(8)
        gudtチェックボックス項目Data(Index).mintchkNm1_Y = strData(9)
        gudtチェックボックス項目Data(Index).mstrchkNm1 = strData(10)
        gudtチェックボックス項目Data(Index).mblnchkNm2Flag = strData(11)
        gudtチェックボックス項目Data(Index).mintchkNm2_X = strData(12)
        gudtチェックボックス項目Data(Index).mintchkNm2_Y = strData(13)
        gudtチェックボックス項目Data(Index).mstrchkNm2 = strData(14)
        gudtチェックボックス項目Data(Index).mblnchkNm3Flag = strData(15)
        gudtチェックボックス項目Data(Index).mintchkNm3_X = strData(16)
        gudtチェックボックス項目Data(Index).mintchkNm3_Y = strData(17)
        gudtチェックボックス項目Data(Index).mstrchkNm3 = strData(18)
        gudtチェックボックス項目Data(Index).mblnchkNm4Flag = strData(19)
        gudtチェックボックス項目Data(Index).mintchkNm4_X = strData(20)
        gudtチェックボックス項目Data(Index).mintchkNm4_Y = strData(21)
        gudtチェックボックス項目Data(Index).mstrchkNm4 = strData(22)
        gudtチェックボックス項目Data(Index).mblnchkNm5Flag = strData(23)
        gudtチェックボックス項目Data(Index).mintchkNm5_X = strData(24)
        gudtチェックボックス項目Data(Index).mintchkNm5_Y = strData(25)
        gudtチェックボックス項目Data(Index).mstrchkNm5 = strData(26)
        ' The sixth box uses fields 27 to 30, the last indices read, which sets the 31-field
        ' minimum.
        gudtチェックボックス項目Data(Index).mblnchkNm6Flag = strData(27)      '001 2008/12/18
        gudtチェックボックス項目Data(Index).mintchkNm6_X = strData(28)      '001 2008/12/18
        gudtチェックボックス項目Data(Index).mintchkNm6_Y = strData(29)      '001 2008/12/18
        gudtチェックボックス項目Data(Index).mstrchkNm6 = strData(30)      '001 2008/12/18

    End Sub
    '紐付け注意
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal Index As Integer)
        ' Same field layout as the checkbox rows; a shorter row throws an index error that lands
        ' in the read routine's Catch.
        gudtラジオボックス項目Data(Index).mintFlag = strData(1)
        gudtラジオボックス項目Data(Index).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(Index).mintLocationX = strData(3)
        gudtラジオボックス項目Data(Index).mintLocationY = strData(4)
        gudtラジオボックス項目Data(Index).mintSizeWidth = strData(5)
        gudtラジオボックス項目Data(Index).mintSizeHeight = strData(6)
        gudtラジオボックス項目Data(Index).mblnchkNm1Flag = strData(7)
        gudtラジオボックス項目Data(Index).mintchkNm1_X = strData(8)
        gudtラジオボックス項目Data(Index).mintchkNm1_Y = strData(9)
        gudtラジオボックス項目Data(Index).mstrchkNm1 = strData(10)
        gudtラジオボックス項目Data(Index).mblnchkNm2Flag = strData(11)
        gudtラジオボックス項目Data(Index).mintchkNm2_X = strData(12)
        gudtラジオボックス項目Data(Index).mintchkNm2_Y = strData(13)
        gudtラジオボックス項目Data(Index).mstrchkNm2 = strData(14)
        gudtラジオボックス項目Data(Index).mblnchkNm3Flag = strData(15)
        gudtラジオボックス項目Data(Index).mintchkNm3_X = strData(16)
        gudtラジオボックス項目Data(Index).mintchkNm3_Y = strData(17)
        gudtラジオボックス項目Data(Index).mstrchkNm3 = strData(18)
        gudtラジオボックス項目Data(Index).mblnchkNm4Flag = strData(19)
        gudtラジオボックス項目Data(Index).mintchkNm4_X = strData(20)
        gudtラジオボックス項目Data(Index).mintchkNm4_Y = strData(21)
        gudtラジオボックス項目Data(Index).mstrchkNm4 = strData(22)
        gudtラジオボックス項目Data(Index).mblnchkNm5Flag = strData(23)
        gudtラジオボックス項目Data(Index).mintchkNm5_X = strData(24)
        gudtラジオボックス項目Data(Index).mintchkNm5_Y = strData(25)
        gudtラジオボックス項目Data(Index).mstrchkNm5 = strData(26)
        gudtラジオボックス項目Data(Index).mblnchkNm6Flag = strData(27)      '001 2008/12/18
        gudtラジオボックス項目Data(Index).mintchkNm6_X = strData(28)      '001 2008/12/18
        gudtラジオボックス項目Data(Index).mintchkNm6_Y = strData(29)      '001 2008/12/18
        gudtラジオボックス項目Data(Index).mstrchkNm6 = strData(30)      '001 2008/12/18
    End Sub


    ''' <summary>
    ''' Copies one item row into gudt項目Data at the given index; numeric fields are converted
    ''' implicitly, so non-numeric text in them throws.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal Index As Integer)
        gudt項目Data(Index).mstrName = strData(1)
        gudt項目Data(Index).mintFlag = strData(2)
        gudt項目Data(Index).mintKey = strData(3)
        gudt項目Data(Index).mintPosX = strData(4)
        gudt項目Data(Index).mintPosY = strData(5)
        gudt項目Data(Index).mintIndex = strData(6)
        gudt項目Data(Index).mintTabStop = strData(7)
        gudt項目Data(Index).mintHome = strData(8)
        gudt項目Data(Index).mintOrder = strData(9)
        gudt項目Data(Index).mintNoteFlag = strData(10)
        gudt項目Data(Index).mstrNoteContents = strData(11)
        ' ToTxtFlag is taken from the row only for enabled items, e.g. 店舗 with flag 1 keeps its 1,
        ' while 大分類 with flag 0 gets 0 whatever field 12 holds.
        If gudt項目Data(Index).mintFlag = 1 Then
            gudt項目Data(Index).mintToTxtFlag = strData(12)
        Else
            gudt項目Data(Index).mintToTxtFlag = 0
        End If

        ' 品番's limits stay text; every other row converts them to Long.
        If Index = C_品番 Then
            gudt項目Data(Index).mstrInitFrom = strData(13).Trim  '品番は文字列設定
            gudt項目Data(Index).mstrInitTo = strData(14).Trim
        Else
            ' Other rows convert the limits to Long, e.g. 商品's To "0999999999999" becomes
            ' 999999999999.
            gudt項目Data(Index).mlngInitFrom = strData(13)
            gudt項目Data(Index).mlngInitTo = strData(14)
        End If
        gudt項目Data(Index).mintNnsMaxByte = strData(15)
        gudt項目Data(Index).mintCopyFlag = strData(16)
        gudt項目Data(Index).mstrMemo1 = strData(17)
        gudt項目Data(Index).mstrMemo2 = strData(18)
    End Sub
    ''' <summary>
    ''' Copies at most the first five command fields into slots 1 to 5; further fields are ignored,
    ''' and when there are fewer fields the remaining slots keep their previous values.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer
        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)   'Command1
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)   'Command2
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)   'Command3
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)   'Command4
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)   'Command5
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Copies fields 1 to 30 of a header row into header names 1 to 30 at the given index.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal Index As Integer)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm23 = strData(23)
        ' Header names 24 to 30 come from fields 24 to 30, so each definition string needs at least
        ' 31 comma fields.
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm27 = strData(27)      '001 2008/12/18
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm28 = strData(28)      '001 2008/12/18
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm29 = strData(29)      '001 2008/12/18
        gudt帳票ヘッダー項目Data(Index).mstrHeaderNm30 = strData(30)      '001 2008/12/18
    End Sub

    ''' <summary>
    ''' Asks for a target file through the common file dialog and, if one is chosen, writes the
    ''' title line, the column line and one line per gdtbMain row, then shows a result message.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        ' Message 26 is shown before the file dialog opens.
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"   '001 2008/12/09
        ' A setting of 1 starts the dialog in the folder last used; any other value starts it in
        ' the configured write folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        ' The suggested file name is the space-free title, an underscore, gstrPGMID and ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".csv"   '001 2008/12/09
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status    '状態
        ' ステイタス 0(成功） 1(ファイル指定無し） 2（クラス以外のエラー）

        If intStatus = 0 Then  '成功
            'ＣＳＶ書出出力処理
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then

                    With gobjCommDB
                        ' Message 27 is shown only when the header and every detail line were written.
                        If .FncGET_MSG(27, 27) = True Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    '----------------------------------------------
                    ' ＣＳＶ書出ディレクトリ保存処理
                    '----------------------------------------------
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        End If

    End Sub

    ''' <summary>
    ''' Writes the title line, then the column line; it returns False and shows message 20 if the
    ''' title line fails, and returns whatever fncCSV_Write_Title returns otherwise.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strTitle As String

        ' The title line is the space-free title, gstrPGMID in parentheses and a CRLF, e.g.
        ' "商品アイテム別売上日報(" & gstrPGMID & ")".
        strTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        ' This is the only write in the export that passes False as the second argument; the
        ' column and detail lines pass True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTitle) = True Then

            If fncCSV_Write_Title() = True Then

                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function

    ''' <summary>
    ''' Builds the column captions in exactly the order fncCSV_Write_Item writes values: row-1 names
    ''' 3, 4, 6 and 7 appear twice, once over a code column and once over a name column.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strTitle As String = ""
        Dim i As Integer = C_ヘッダー1

        strTitle = "店舗" & "," & "店舗名称" & ","
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm1 & ","       '商品（ｺｰﾄﾞ)
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm2 & ","       '商品名
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 & ","       'アイテム(ｺｰﾄﾞ)
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm3 & ","       'アイテム名
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 & ","       'ブランド(ｺｰﾄﾞ)
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm4 & ","       'ブランド名
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm5 & ","       '品番
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm6 & ","       'サイズ(ｺｰﾄﾞ)
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm6 & ","       'サイズ名
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm7 & ","       'カラー(ｺｰﾄﾞ)
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm7 & ","       'カラー名
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm8 & ","       '売上数量
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm9 & ","       '上代
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm10 & ","      '売上額
        ' Uses the same 下代表示 test as the detail writer, so both lines have 17 columns without cost
        ' and 19 with it, each ending in a trailing comma.
        If gintIni下代表示 <> 0 Then  '下代を表示する
            strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm11 & ","       '下代
            strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm12 & ","       '粗利率
        End If
        strTitle = strTitle & gudt帳票ヘッダー項目Data(i).mstrHeaderNm13 & ","       '在庫日数

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then

            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If

    End Function

    ''' <summary>
    ''' Writes one line per gdtbMain row in table order, advancing the progress bar; it returns True
    ''' when every line was written and False at the first failed write, which also stops the loop.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim MyDataRow As DataRow
        Dim intRowCont As Integer = 0
        Dim intJi As Integer     '値Ｔｅｍｐ

        Dim objTENPO(0) As Object '店舗コード保存用

        Dim TenpoRow As DataRow '店舗コード保存用

        ' Progress total is the row count; the current value climbs by one per row.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRowCont
        '----------------------------------------------
        ' ＣＳＶ書出
        '----------------------------------------------
        fncCSV_Write_Item = True

        For Each MyDataRow In gdtbMain.Rows


            intRowCont = intRowCont + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRowCont
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)   'プログレスバー表示

            Dim strMeisai As String = ""

            '店舗コード
            strMeisai = strMeisai & CType(MyDataRow.Item("TENPO"), Integer) & ","

            ' 店舗名称
            objTENPO(0) = CType(MyDataRow.Item("TENPO"), Integer)
            ' Looks up the store name by primary key in the dialog's store table; a code missing
            ' from that table gets the text of message 87 instead of a name.
            TenpoRow = gFrmプリント範囲.gdtbTenpo.Rows.Find(objTENPO)
            If TenpoRow Is Nothing Then
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        strMeisai = strMeisai & .mstrMsg_1 & ","
                    End If
                End With
            Else
                strMeisai = strMeisai & TenpoRow.Item("NM").ToString & ","
            End If

            '商品コード
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("SYOHN"), Long), "0") & ","

            '商品名称
            strMeisai = strMeisai & CType(MyDataRow.Item("SYOHNNM"), String) & ","

            'アイテム（部門）コード
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("BUMON"), Integer), "0") & ","

            'アイテム（部門）名称
            strMeisai = strMeisai & CType(MyDataRow.Item("BUMONNM"), String) & ","

            'ブランド（メーカー）コード
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("MAKER"), Integer), "0") & ","

            'ブランド（メーカー）名称
            strMeisai = strMeisai & CType(MyDataRow.Item("MAKERNM"), String) & ","

            '品番
            strMeisai = strMeisai & CType(MyDataRow.Item("HINBAN"), String) & ","

            'サイズＣｏｄｅ
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("SIZE"), Integer), "0") & ","

            'サイズ名称
            strMeisai = strMeisai & CType(MyDataRow.Item("SIZENM"), String) & ","

            'カラーＣｏｄｅ
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("COLO"), Integer), "0") & ","

            'カラー名称
            strMeisai = strMeisai & CType(MyDataRow.Item("COLONM"), String) & ","

            '売上数量
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("KOSU"), Integer), "0") & ","

            '上代
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("UKEI"), Integer), "0") & ","

            '売上額
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("URKEI"), Integer), "0") & ","
            ' Cost and margin columns are added only when 下代表示 is non-zero, matching the title
            ' line.
            If gintIni下代表示 <> 0 Then  '下代を表示する
                '下代
                strMeisai = strMeisai & Format(CType(MyDataRow.Item("DKEI"), Integer), "0") & "," '下代 

                '粗利率
                If CType(MyDataRow.Item("KOSU"), Decimal) > 0 Then
                    ' A zero cost or zero sales amount gives margin 0, which also keeps the
                    ' division below from running with a zero divisor.
                    If CType(MyDataRow.Item("DKEI"), Decimal) = 0 Or CType(MyDataRow.Item("URKEI"), Decimal) = 0 Then
                        intJi = 0
                    Else
                        ' Margin is (sales − cost) / sales × 100, rounded by Convert.ToInt32 to
                        ' the nearest even integer on a tie, e.g. sales 10000 and cost 6000 give
                        ' 40.
                        intJi = Convert.ToInt32(((CType(MyDataRow.Item("URKEI"), Decimal) - CType(MyDataRow.Item("DKEI"), Decimal)) / CType(MyDataRow.Item("URKEI"), Decimal)) * 100)
                    End If
                    strMeisai = strMeisai & Format(intJi, "#0") & ","
                Else
                    strMeisai = strMeisai & ","
                End If


            End If


            '在庫日数
            strMeisai = strMeisai & Format(CType(MyDataRow.Item("DATE"), Integer), "0") & ","

            ' Each line is written as soon as it is built, so lines already written stay in the
            ' file when a later write fails.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMeisai) = True Then
                fncCSV_Write_Item = True
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Rebuilds gdtbMain from scratch: Reset drops earlier columns, keys and rows, then the columns
    ''' are added with 0 or empty-string defaults and a six-column primary key.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim dataCol(5) As DataColumn
        gdtbMain.Reset()
        gdtbMain.Clear()

        dataCol(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))   '店舗コード
        dataCol(1) = gdtbMain.Columns.Add("BUMON", GetType(Integer))  '部門コード
        dataCol(2) = gdtbMain.Columns.Add("SYOHN", GetType(Long))    '商品コード
        dataCol(3) = gdtbMain.Columns.Add("REGNO", GetType(Integer))   'レジno
        dataCol(4) = gdtbMain.Columns.Add("DENP", GetType(Integer))  '伝票no
        dataCol(5) = gdtbMain.Columns.Add("GYO", GetType(Integer))    '行no

        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("BUMON").DefaultValue = 0
        gdtbMain.Columns("SYOHN").DefaultValue = 0
        gdtbMain.Columns("REGNO").DefaultValue = 0
        gdtbMain.Columns("DENP").DefaultValue = 0
        gdtbMain.Columns("GYO").DefaultValue = 0

        ' The key order TENPO, BUMON, SYOHN, REGNO, DENP, GYO must match the six-value arrays
        ' passed to Rows.Find; a second row with the same key would be rejected by Rows.Add.
        gdtbMain.PrimaryKey = dataCol

        gdtbMain.Columns.Add("BUMONNM", GetType(String)) '部門名称
        gdtbMain.Columns("BUMONNM").DefaultValue = ""

        gdtbMain.Columns.Add("SYOHNNM", GetType(String)) '商品名称
        gdtbMain.Columns("SYOHNNM").DefaultValue = ""

        gdtbMain.Columns.Add("MAKER", GetType(Integer)) '商品　メーカー
        gdtbMain.Columns("MAKER").DefaultValue = 0

        gdtbMain.Columns.Add("MAKERNM", GetType(String)) '商品　メーカー名称
        gdtbMain.Columns("MAKERNM").DefaultValue = ""

        gdtbMain.Columns.Add("HINBAN", GetType(String)) '品番
        gdtbMain.Columns("HINBAN").DefaultValue = ""

        gdtbMain.Columns.Add("SIZE", GetType(Integer)) 'サイズ
        gdtbMain.Columns("SIZE").DefaultValue = 0

        gdtbMain.Columns.Add("COLO", GetType(Integer)) 'カラー
        gdtbMain.Columns("COLO").DefaultValue = 0

        gdtbMain.Columns.Add("SIZENM", GetType(String)) 'サイズ
        gdtbMain.Columns("SIZENM").DefaultValue = ""

        gdtbMain.Columns.Add("COLONM", GetType(String)) 'カラー
        gdtbMain.Columns("COLONM").DefaultValue = ""

        gdtbMain.Columns.Add("KOSU", GetType(Decimal)) '点数
        gdtbMain.Columns("KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("DKEI", GetType(Decimal)) '下代計
        gdtbMain.Columns("DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("UKEI", GetType(Decimal)) '上代計
        gdtbMain.Columns("UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("URKEI", GetType(Decimal)) '売上計
        gdtbMain.Columns("URKEI").DefaultValue = 0

        ' DATE holds the day count computed in subMain_Insert.
        gdtbMain.Columns.Add("DATE", GetType(Integer)) '在庫日数

        gdtbMain.Columns("DATE").DefaultValue = 0

    End Sub


    ''' <summary>
    ''' Feeds every row of the monitor form's output table, in its stored order, through
    ''' subRowData_Syori.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori()
        Dim intI As Integer
        Dim intRec_Cnt As Integer

        With gFrmモニター明細
            '【店舗テーブル】
            intRec_Cnt = .gdtbOutTableM.Rows.Count
            For intI = 0 To intRec_Cnt - 1
                '----------------------------------------------------
                ' 内部集計テーブルデータ明細作成行　単位処理
                '----------------------------------------------------
                Call subRowData_Syori(.gdtbOutTableM.Rows(intI))
            Next intI
        End With
    End Sub

    ''' <summary>
    ''' Reads one source row into gItemData, fills in department, maker, product, colour and size
    ''' details, and inserts a main-table row unless one with the same six-part key already exists,
    ''' in which case the source row is dropped rather than added to the existing row.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)
        Dim key(5) As Object ' key 
        Dim objBUMON(0) As Object '部門コード保存用
        Dim objMAKER(0) As Object 'メーカーコード保存用

        Dim BumonRow As DataRow '部門コード保存用

        '----------------------------------------------------
        ' 現在行内容のキー項目　取得
        '----------------------------------------------------

        gItemData.intTenpo = CType(dROW.Item("TENPO"), Integer)
        gItemData.intBumon = CType(dROW.Item("BUMON"), Integer)
        ' The source column JAN fills the product code that becomes SYOHN in the main table.
        gItemData.lngSyohn = CType(dROW.Item("JAN"), Long)
        gItemData.intRegNo = CType(dROW.Item("REGNO"), Integer)
        gItemData.intDenp = CType(dROW.Item("DENP"), Integer)
        gItemData.intGyo = CType(dROW.Item("GYO"), Integer)
        gItemData.intMaker = CType(dROW.Item("MAKER"), Integer)
        gItemData.decKosu = CType(dROW.Item("KOSU"), Decimal)
        gItemData.decDKei = CType(dROW.Item("DKEI"), Decimal)
        gItemData.decUKei = CType(dROW.Item("UKEI"), Decimal)
        gItemData.decURKei = CType(dROW.Item("URKEI"), Decimal)
        gItemData.strHinban = CType(dROW.Item("HINBAN"), String)
        gItemData.lngColoNo = CType(dROW.Item("COLONO"), Long)
        gItemData.lngSizeNo = CType(dROW.Item("SIZENO"), Long)

        '部門名称をセット
        objBUMON(0) = gItemData.intBumon
        ' The department and maker tables belong to the print-range dialog and are searched by
        ' primary key; a missing code yields an empty name.
        BumonRow = gFrmプリント範囲.gdtbBumon.Rows.Find(objBUMON)
        If BumonRow Is Nothing Then
            gItemData.strBumonNm = ""
        Else
            gItemData.strBumonNm = BumonRow.Item("NM").ToString
        End If

        objMAKER(0) = gItemData.intMaker
        ' BumonRow is reused for the maker lookup and later for the main-table lookup.
        BumonRow = gFrmプリント範囲.gdtbMaker.Rows.Find(objMAKER)
        If BumonRow Is Nothing Then
            gItemData.strMakerNm = ""
        Else
            gItemData.strMakerNm = BumonRow.Item("NM").ToString
        End If

        With gobjSyohn
            ' Clears the product buffer and keys element 0 by company, store and product code;
            ' subMain_Insert reads mintESDATE and mstrNM from element 0 afterwards.
            .sub商品_Clear_All()           'テーブルクリア

            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = gItemData.intTenpo
            .mudtSYOHN(0).mlngCD = gItemData.lngSyohn

            ' When the fetch fails, the sale start becomes 0 and the name empty, so the inserted
            ' row gets a DATE of 0 and no product name.
            If .fnc商品_get <> False Then
            Else

                .mudtSYOHN(0).mintESDATE = 0
                .mudtSYOHN(0).mstrNM = ""

            End If

        End With

        gItemData.strColoNm = ""   '名称変数クリア
        With gobjSname
            ' The colour name is looked up with main key 8 only for numbers above 0; otherwise it
            ' stays empty.
            If gItemData.lngColoNo > 0 Then
                .mintKaisya = gintIni会社  'Key値設定（会社)
                .mintMain = 8    'Key値設定（大項目)
                .mlngSub = gItemData.lngColoNo           'Key値設定（小項目)
                .fncSname_Check()
                gItemData.strColoNm = .mstrSname_Name
            End If
        End With

        gItemData.strSizeNm = ""   '名称変数クリア
        With gobjSname
            .mstrSname_Name = ""
            If gItemData.lngSizeNo > 0 Then

                .mintKaisya = gintIni会社   'Key値設定（会社)
                ' Sizes use main key 6; the name buffer is cleared first, so a skipped lookup
                ' cannot carry over an earlier name.
                .mintMain = 6    'Key値設定（大項目)
                .mlngSub = gItemData.lngSizeNo   'Key値設定（小項目)

                .fncSname_Check()
                gItemData.strSizeNm = .mstrSname_Name
            End If
        End With

        'データテーブル内容のキーをもとにdtbMainを検索

        key(0) = gItemData.intTenpo   '店舗
        key(1) = gItemData.intBumon  '部門
        key(2) = gItemData.lngSyohn  '商品
        key(3) = gItemData.intRegNo  'レジno
        key(4) = gItemData.intDenp    '伝票No
        key(5) = gItemData.intGyo   '行　
        BumonRow = gdtbMain.Rows.Find(key)  '2010/01/11
        If BumonRow Is Nothing Then
            '----------------------------------
            ' データ無しの場合、新規処理
            '----------------------------------
            Call subMain_Insert()
        End If

    End Sub

    ''' <summary>
    ''' Builds a new main-table row from gItemData and the product buffer and adds it; the caller
    ''' has already confirmed that the key is not present.
    ''' </summary>
    Private Sub subMain_Insert()

        Dim intESDATE As Integer    '販売開始日
        Dim datFrom As Date         '検索開始日
        Dim datHS As Date           '販売開始日日付

        intESDATE = gobjSyohn.mudtSYOHN(0).mintESDATE
        ' The date box text is converted implicitly to Date, so text that cannot be parsed as a
        ' date throws here.
        datFrom = gFrmプリント範囲.txt日付From.Text

        Dim NewRow As DataRow
        NewRow = gdtbMain.NewRow

        NewRow.Item("TENPO") = gItemData.intTenpo
        NewRow.Item("BUMON") = gItemData.intBumon
        NewRow.Item("SYOHN") = gItemData.lngSyohn
        NewRow.Item("REGNO") = gItemData.intRegNo
        NewRow.Item("DENP") = gItemData.intDenp
        NewRow.Item("GYO") = gItemData.intGyo
        NewRow.Item("MAKER") = gItemData.intMaker
        NewRow.Item("BUMONNM") = gItemData.strBumonNm
        NewRow.Item("MAKERNM") = gItemData.strMakerNm
        NewRow.Item("SYOHNNM") = gobjSyohn.mudtSYOHN(0).mstrNM
        NewRow.Item("HINBAN") = gItemData.strHinban  '品番
        ' Size and colour numbers are held as Long but stored into Integer columns.
        NewRow.Item("SIZE") = gItemData.lngSizeNo ' サイズNo
        NewRow.Item("COLO") = gItemData.lngColoNo '  カラーNo
        NewRow.Item("SIZENM") = gItemData.strSizeNm ' サイズ名
        NewRow.Item("COLONM") = gItemData.strColoNm '  カラー名
        NewRow.Item("KOSU") = gItemData.decKosu  '売上数量
        NewRow.Item("DKEI") = gItemData.decDKei   '下代
        NewRow.Item("UKEI") = gItemData.decUKei   '上代
        NewRow.Item("URKEI") = gItemData.decURKei '売上額
        '在庫日数
        If intESDATE = 0 Then
            NewRow.Item("DATE") = 0
        Else
            ' The eight-digit sale start is formatted as "####/##/##" and parsed as a date;
            ' DateDiff then counts whole days from it to the report date, e.g. a start ten days
            ' earlier gives 10, and a later start gives a negative count.
            datHS = CType(Format(intESDATE, "0000/00/00"), Date)
            NewRow.Item("DATE") = DateDiff(DateInterval.Day, datHS, datFrom)
        End If

        gdtbMain.Rows.Add(NewRow)
    End Sub

    ''' <summary>
    ''' Handles the dialog's function-key event: it resets progress and message, then dispatches on
    ''' the key code; codes with no Case only get that reset.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' A new report form is created on every event, whether or not a report is shown.
        Dim frmReportPrint As New mFrmRptPrint   '001 2008/12/10   '001 2008/12/11

        Dim Rtn As Integer   '001 2014/11/07 ***Start

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0              'プログレスバーセット
            .CntFP.cntsubFP_Disp(6)                   'プログレスバー表示
            .CntFP.mcntFPstrMsg = ""            'メッセージセット
            .CntFP.cntsubFP_Disp(5)                   'メッセージ表示
            gintRbnFlag1 = 0
            gintRbnFlag2 = 0
            Select Case e    'function,
                ' Shows the settings form modally, disposes it and redraws the function panel.
                Case C_F設定    '17
                    Dim FrmSK2146_設定 As New FrmSK2146_設定    '001 2009/02/16
                    FrmSK2146_設定.ShowDialog()                     '001 2009/02/16
                    FrmSK2146_設定.Dispose()
                    FrmSK2146_設定 = Nothing                        '001 2009/02/16
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了    '001 2008/12/16
                    ' Copies the operator from the dialog into the global so that FormClosed
                    ' writes it back.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case C_F印刷    ' 5
                    If fnc実行条件チェック() = True Then
                        ' The run fills gdtbMain and mdecRec_Cnt; the report opens only when rows
                        ' were found, with print type 1 for display.
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            frmReportPrint.ShowDialog()
                            frmReportPrint.Dispose()
                            frmReportPrint = Nothing

                        End If
                    End If
                Case C_F即印刷    ' 6
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            '010 2019/01/24 ST
                            With gobjCommDB
                                ' Message 24 before the report form opens, 25 once it closes.
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
                            gFrmプリント範囲.CntFP.Refresh()                       '006 2010/03/02
                            ' Print type 2 marks immediate printing; the Refresh calls repaint the
                            ' message before and after the modal report form.
                            gintPrintType = 2
                            frmReportPrint.ShowDialog()
                            frmReportPrint.Dispose()
                            frmReportPrint = Nothing
                            '010 2019/01/24 ED

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
                            gFrmプリント範囲.CntFP.Refresh()                       '006 2010/03/02
                        End If
                    End If
                Case C_FＰＤＦ   '007
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                ' Message 28 is shown before the PDF file dialog opens.
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
                            ' The PDF path reuses the common file dialog; the report opens with
                            ' print type 3 only when a file was chosen, i.e. status 0.
                            Rtn = fncPDFFile_Out()                        '　PDFファイル出力
                            If Rtn = 0 Then
                                gintPrintType = 3
                                frmReportPrint.ShowDialog()
                                frmReportPrint.Dispose()
                                frmReportPrint = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
                        End If

                    End If

                Case C_FＣＳＶ    '008
                    If fnc実行条件チェック() = True Then


                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            ' The CSV is written from the sorted gdtbMain that the run just
                            ' produced.
                            subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
                        End If

                    End If
            End Select
        End With
        e = 0

    End Sub

    ''' <summary>
    ''' Returns False with message 17 when the dialog reports an input error or when neither
    ''' print-store checkbox is ticked; otherwise True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
            'プリント店舗のチェック
            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function

    ''' <summary>
    ''' Turns the dialog's range boxes into filters for the monitor query: an item with flag 1 gets
    ''' a filter unless its From is 0 and its To reaches the item's maximum, e.g. 部門 0 to 9999 stays
    ''' unfiltered while 10 to 20 filters those codes.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrmモニター明細
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' In all-stores mode the typed store range is used; otherwise the store is fixed
                ' to the configured processing store for both ends.
                If gintIni処理店舗 = 99999 Then

                    ' The box text goes through CType to Long, so an empty or non-numeric box
                    ' throws here.
                    If CType(gFrmプリント範囲.txt店舗From.Text, Long) = 0 And CType(gFrmプリント範囲.txt店舗To.Text, Long) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CType(gFrmプリント範囲.txt店舗From.Text, Long)  'From
                        .gPara基本(3).lngTo = CType(gFrmプリント範囲.txt店舗To.Text, Long)        'To
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗  'From   '010 2019/01/24
                    .gPara基本(3).lngTo = gintIni処理店舗        'To   '010 2019/01/24

                End If

            End If
            ' 年月日
            .gPara基本(1).blnWhereFlag = True

            ' 大分類(コード指定)
            If gudt項目Data(C_大分).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt大分類From.Text, Long) = 0 And CType(gFrmプリント範囲.txt大分類To.Text, Long) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = CType(gFrmプリント範囲.txt大分類From.Text, Long)   'From
                    .gPara基本(4).lngTo = CType(gFrmプリント範囲.txt大分類To.Text, Long)      'To
                End If
            End If

            ' 分類(番号指定)
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt分類From.Text, Long) = 0 And CType(gFrmプリント範囲.txt分類To.Text, Long) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    .gPara基本(5).lngFrom = CType(gFrmプリント範囲.txt分類From.Text, Long)     'From
                    .gPara基本(5).lngTo = CType(gFrmプリント範囲.txt分類To.Text, Long)       'To
                End If
            End If
            ' アイテム(部門)(コード指定)
            If gudt項目Data(C_部門).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt部門From.Text, Long) = 0 And CType(gFrmプリント範囲.txt部門To.Text, Long) >= 9999 Then
                Else
                    .gPara基本(6).blnWhereFlag = True
                    .gPara基本(6).lngFrom = CType(gFrmプリント範囲.txt部門From.Text, Long)   'From
                    .gPara基本(6).lngTo = CType(gFrmプリント範囲.txt部門To.Text, Long)        'To
                End If
            End If
            ' 仕入先(コード指定)
            If gudt項目Data(C_仕入先).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt仕入先From.Text, Long) = 0 And CType(gFrmプリント範囲.txt仕入先To.Text, Long) >= 999999 Then
                Else
                    .gPara基本(7).blnWhereFlag = True
                    .gPara基本(7).lngFrom = CType(gFrmプリント範囲.txt仕入先From.Text, Long)   'From
                    .gPara基本(7).lngTo = CType(gFrmプリント範囲.txt仕入先To.Text, Long)       'To
                End If
            End If
            ' ブランド(メーカー)(コード指定)
            If gudt項目Data(C_メーカー).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txtメーカーFrom.Text, Long) = 0 And CType(gFrmプリント範囲.txtメーカーTo.Text, Long) >= 999999999 Then
                Else
                    .gPara基本(8).blnWhereFlag = True
                    .gPara基本(8).lngFrom = CType(gFrmプリント範囲.txtメーカーFrom.Text, Long)  'From
                    .gPara基本(8).lngTo = CType(gFrmプリント範囲.txtメーカーTo.Text, Long)      'To
                End If
            End If
            ' クラスコード指定
            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txtクラスFrom.Text, Long) = 0 And CType(gFrmプリント範囲.txtクラスTo.Text, Long) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = CType(gFrmプリント範囲.txtクラスFrom.Text, Long)  'From
                    .gPara基本(9).lngTo = CType(gFrmプリント範囲.txtクラスTo.Text, Long)      'To
                End If
            End If
            ' 商品(コード指定)
            If gudt項目Data(C_商品).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt商品From.Text, Long) = 0 And CType(gFrmプリント範囲.txt商品To.Text, Long) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = CType(gFrmプリント範囲.txt商品From.Text, Long)  'From
                    .gPara基本(10).lngTo = CType(gFrmプリント範囲.txt商品To.Text, Long)      'To
                End If
            End If
            ' 担当者(コード指定)
            If gudt項目Data(C_担当者).mintFlag = 1 Then '担当者入力不可 2016/10/21
                If CType(gFrmプリント範囲.txt担当者From.Text, Long) = 0 And CType(gFrmプリント範囲.txt担当者To.Text, Long) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = CType(gFrmプリント範囲.txt担当者From.Text, Long)  'From
                    .gPara基本(11).lngTo = CType(gFrmプリント範囲.txt担当者To.Text, Long)      'To
                End If
            End If
            ' 得意先(コード指定)
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txt得意先From.Text, Long) = 0 And CType(gFrmプリント範囲.txt得意先To.Text, Long) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = CType(gFrmプリント範囲.txt得意先From.Text, Long)  'From
                    .gPara基本(12).lngTo = CType(gFrmプリント範囲.txt得意先To.Text, Long)      'To
                End If
            End If

            ' 委託(コード指定)
            If gudt項目Data(C_委託).mintFlag = 1 Then
                ' 委託 counts as unfiltered only when To equals 999999999 exactly, whereas the other
                ' items use >=; the default definition's To for 委託 is 9, so its default range
                ' produces a filter.
                If CType(gFrmプリント範囲.txt委託From.Text, Long) = 0 And CType(gFrmプリント範囲.txt委託To.Text, Long) = 999999999 Then
                Else
                    ' The slots for 委託, レポート and レジ are 19, 15 and 20, which differ from those
                    ' items' C_ indices.
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = CType(gFrmプリント範囲.txt委託From.Text, Long)  'From
                    .gPara基本(19).lngTo = CType(gFrmプリント範囲.txt委託To.Text, Long)      'To
                End If
            End If

            ' レポート(コード指定)
            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txtレポートFrom.Text, Long) = 0 And CType(gFrmプリント範囲.txtレポートTo.Text, Long) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = CType(gFrmプリント範囲.txtレポートFrom.Text, Long)  'From
                    .gPara基本(15).lngTo = CType(gFrmプリント範囲.txtレポートTo.Text, Long)      'To
                End If
            End If
            ' レジ(コード指定)
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CType(gFrmプリント範囲.txtレジFrom.Text, Long) = 0 And CType(gFrmプリント範囲.txtレジTo.Text, Long) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = CType(gFrmプリント範囲.txtレジFrom.Text, Long)  'From
                    .gPara基本(20).lngTo = CType(gFrmプリント範囲.txtレジTo.Text, Long)      'To
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Asks for a PDF target through the same file dialog used for CSV, shows a message for the
    ''' status, and returns the status so that the caller opens the report only on 0.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"   '001 2008/12/09
        ' The dialog always starts in the configured PDF folder; unlike CSV, no last-used folder
        ' is kept.
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "_" + gstrPGMID + ".PDF"   '001 2008/12/09
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status    '状態
        ' ステイタス 0(成功） 1(ファイル指定無し） 2（クラス以外のエラー）

        If intStatus = 0 Then  '成功
            With gobjCommDB
                ' Message 29 on success. Status 2 shows message 23 here, while the CSV path shows 22.
                If .FncGET_MSG(29, 29) = True Then '800 2014/07/02
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then '804 2014/07/03
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then     '700 2014/06/12   *** 22 => 23
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)  '表示
        End If
        fncPDFFile_Out = intStatus
    End Function

    ''' <summary>
    ''' Runs one report fetch in five progress steps: it clears gdtbMain, sets up the monitor form
    ''' for one day, lets it fetch, copies the rows into gdtbMain, sorts them into a new table and
    ''' reports when nothing was found.
    ''' </summary>
    Private Sub subプリント実行処理()

        Dim strSort As String = ""
        Dim dtbSort1 As DataTable
        Dim dvuSort1 As DataView
        Dim drvSort1 As DataRowView

        '--------------------------------------------------------------------------------
        ' ORDER BY TENPO , BUMON , SYOHN , DENP , GYO
        '--------------------------------------------------------------------------------
        strSort = "TENPO , BUMON , SYOHN , DENP , GYO "

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 5   '全体数セット
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)     'プログレスバー表示

            With gobjCommDB
                ' Message 37 at the start of a run.
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)     'メッセージ表示


            ' Rows from an earlier run are removed before the fetch; the schema is kept.
            gdtbMain.Clear()
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)     'プログレスバー表示
            '--------------------------------------------------
            'モニター明細
            'パラメータ（Parameter)クラス　定義　インスタンス（実態）作成
            '--------------------------------------------------
            With gFrmモニター明細
                'ヘッダー部パー定義クリア処理
                .subPara_new()
                .gintBaraType = 0        '単位（ヘッダー行、品上行、品番行、バラ行）
                .gintTABLE = 34        'テーブル選択

                .gblnGeT明細 = True                       '売上明細_TABLE
                .gblnGet合計 = False                       '売上合計_TABLE

                .gblnFrmDisp = True
                .WindowState = FormWindowState.Minimized   '2010/01/12

                '--------------------------------------------------------------------------
                ' 基本テーブルオーダーＢＹ値設定
                '--------------------------------------------------------------------------
                .gPara基本(3).intOrderBy = 0   '店舗番号（コード)

                ' Sort positions 0 to 3 go to the store, department, product and register slots.
                .gPara基本(6).intOrderBy = 1   '部門番号（コード)

                .gPara基本(10).intOrderBy = 2

                .gPara基本(20).intOrderBy = 3  '010 2019/01/24 「商品アイテム別売上日報.xml」出力順→「レジ」

                '--------------------------------------------------

                ' 項目
                .gPara取得M(3).blnGetFlag = True
                .gPara取得M(4).blnGetFlag = True
                .gPara取得M(5).blnGetFlag = True
                .gPara取得M(10).blnGetFlag = True
                .gPara取得M(11).blnGetFlag = True
                .gPara取得M(15).blnGetFlag = True
                .gPara取得M(16).blnGetFlag = True
                .gPara取得M(18).blnGetFlag = True
                .gPara取得M(23).blnGetFlag = True
                .gPara取得M(30).blnGetFlag = True
                .gPara取得M(32).blnGetFlag = True
                .gPara取得M(34).blnGetFlag = True
                .gPara取得M(53).blnGetFlag = True   ' Get)   年月日   '
                .gPara取得M(54).blnGetFlag = True   ' Get)   年月日   '
                .gPara取得M(55).blnGetFlag = True   ' Get)   年月日   '

                ' Where 
                .gPara基本(1).blnWhereFlag = True
                ' Slashes are removed and the text converted to Long, e.g. "aaaa/bb/cc" becomes
                ' aaaabbcc; From and To both come from the From box, so the query covers a single
                ' day.
                .gPara基本(1).lngFrom = CType(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""), Long)     '売上年月日ＴＭＰ
                .gPara基本(1).lngTo = CType(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""), Long)       '売上年月日・ＴＭＰ
                ' Range filters are added after subPara_new and the date so that they are not
                ' reset.
                Call sub集計明細_共通項目作成()

                ' The monitor form is minimised and shown modally; its gdtbOutTableM holds the
                ' fetched rows once it returns.
                .ShowDialog()  'データ取得処理実行

                ' This is a provisional count of fetched rows; it is replaced by the main-table
                ' count once duplicates are dropped.
                mdecRec_Cnt = .gdtbOutTableM.Rows.Count

            End With
            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)
            Call subdtbData_To_dtbMain_Syori() ' データテーブル内容をdtbMainへ編集処理

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            ' Sorting is done through the default view and copied row by row into a clone, which
            ' carries the schema and primary key, so gdtbMain ends up physically in TENPO, BUMON,
            ' SYOHN, DENP, GYO order.
            dvuSort1 = gdtbMain.DefaultView  'データビューに並べ変え前テーブルをセット '001 2008/12/18
            dtbSort1 = gdtbMain.Clone      '新規仮テーブル作成 2009/02/09
            dvuSort1.Sort = strSort                             '並べ変え指定
            For Each drvSort1 In dvuSort1
                dtbSort1.ImportRow(drvSort1.Row)               '新規テーブルに並べ変え後の行を追加
            Next

            gdtbMain.Clear()
            ' gdtbMain now refers to the sorted table, which later runs clear and refill; the CSV
            ' writer and report read it in this order.
            gdtbMain = dtbSort1

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)     'プログレスバー表示

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)  '初期化

            mdecRec_Cnt = gdtbMain.Rows.Count

            ' With no rows, message 15 is shown, focus goes to the store box if it is enabled and
            ' otherwise to the date box, and the progress bar is reset.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)     'プログレスバー非表示
            End If

        End With

    End Sub

    ''' <summary>
    ''' Serialised shape of the screen-definition file: each field becomes an XML element named
    ''' after it, so renaming a field leaves that element unread in existing files, and each value
    ''' is one comma-separated row for the parser.
    ''' </summary>
    Public Structure XmlData
        ' スプレッド内項目 値
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure

End Class
