' Holds the program-wide state of SK2146 as public module fields: settings with Ini in their
' names, one shared instance of each master-table access class, empty DataTables, form objects,
' screen colours and fixed-size arrays of report and screen items. The four name-lookup functions
' at the end share one pattern. Each writes gintIni会社 and a code into a shared master object,
' calls its check or get method and returns the found name. If nothing is found, it returns the
' text of message 87 from gobjCommDB, or an empty string if that message cannot be read. Because
' the master objects are single shared instances, every lookup overwrites the key fields left by
' the previous call.
Option Strict Off
Option Explicit On 

Imports System.Data.OracleClient
Imports clsCommDB
Imports cls共通
Imports clsTENPO
Imports clsBUMON
Imports clsSYSTM
Imports clsTANTO
Imports clsMAKER
Imports clsSYOHN
Imports clsSNAME
Imports frmMASTER_GET
Imports Frmプリント範囲
Imports Frmプリント範囲.mFrmプリント範囲
Imports Frmモニター明細

Module ModSK2146_Main

    Public mblnFromTo As Boolean  'レポート例用
    Public Structure FromToData
        Dim strFrom As String   'レポート例用
        Dim strTo As String   'レポート例用
    End Structure   'レポート例用

    ''' <summary>
    ''' One sales line as the report uses it: the keys (store, department, product, register, slip,
    ''' line), the names read for those keys, and the quantity and totals. Decimal fields keep
    ''' amounts exact, and colour and size each carry a number and a name.
    ''' </summary>
    Public Structure UriData
        Dim intTenpo As Integer   '売上-店舗
        Dim intBumon As Integer   '売上-部門
        Dim strBumonNm As String   '売上-部門名称
        Dim lngSyohn As Long   '売上-商品
        Dim intRegNo As Integer   '売上-レジ№
        Dim intDenp As Integer   '売上-伝票№
        Dim intGyo As Integer   '売上-行№
        Dim intMaker As Integer   '売上-ﾒｰｶｰ№
        Dim strMakerNm As String   '売上-ﾒｰｶｰ名称
        Dim decKosu As Decimal  '売上-個数
        Dim decDKei As Decimal  '売上-伝票金額計
        Dim decUKei As Decimal  '売上-売上金額計
        Dim decURKei As Decimal  '売上-売上金額計(売上分析)
        Dim strHinban As String   '売上-品番
        Dim lngColoNo As Long   '売上-色№

        Dim lngSizeNo As Long   '売上-ｻｲｽﾞ№

        Dim strColoNm As String   '色名
        Dim strSizeNm As String   'サイズ名
    End Structure

    '画面-帳票項目
    Public gItemData As UriData   '売上行

    '帳票タイトル名
    Public gHeaderTitle As String                       '帳票タイトル
    Public gintRbnFlag As Integer                       'ラジオボックスフラグ
    Public gstrPrinterNm As String                      'プリンター名
    Public gHandle As IntPtr

    ''' <summary>
    ''' Thirty string slots for report column headings; gudt帳票ヘッダー項目Data holds several rows of them.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' Upper bound 4 gives five rows, indexes 0 to 4, each with 30 heading strings.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目

    ''' <summary>
    ''' Identification strings fixed in code rather than read with the other settings.
    ''' </summary>
    Public gstrName As String = "NNS_MATE"
    Public gstrVER As String = "Ver 1.00"
    Public gstrPGMID As String = "SK2146"

    ''' <summary>
    ''' gintIni会社 is the company code that every lookup function below writes into a master object
    ''' before querying.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String

    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String

    Public gintInt複数起動 As Integer

    Public glngIni担当者 As Long

    Public gstrIniオラクル As String

    '処理日(システム日付)
    Public gobj日付管理 As New mCls日付管理

    'ログイン
    Public mcnnMate As New OracleConnection

    ''' <summary>
    ''' Single shared instances; the lookup functions set key fields on these same objects, so their
    ''' state is overwritten on each call.
    ''' </summary>
    Public gobjCommDB As New mclsCommDB
    Public gobjTenpo As New mclsTENPO
    Public gobjBumon As New mclsBUMON
    Public gobjSystm As New mclsSYSTM
    Public gobjTanto As New mclsTANTO
    Public gobjMaker As New mclsMAKER
    Public gobjSyohn As New mclsSYOHN
    Public gobjSname As New mclsSNAME

    '初期値
    Public gstrAPL_PATH As String

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintPrintType As Integer

    Public gstrIniCSV_READ_PATH As String           'データ受信フォルダー
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer          '終了時はMAXファイルを表示
    Public gstrIniCSV_WRITE_PATH As String          'データ保存フォルダー
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer         '終了時はMAXファイルを表示
    Public gstrIniEXCEL_PATH As String              'EXCELファイル用フォルダー
    Public gstrIniPDF_PATH As String                'データ保存フォルダー
    Public gstrIniLOG_PATH As String                'データ保存フォルダー
    Public gstrIniLOG As String


    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer

    Public gintIni検索 As Integer

    '□20080709
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer

    Public gintIni下代表示 As Integer

    '売上用
    Public gblnItemTenpo As Boolean                 '商品マスタ店舗
    Public gblnAllTenpo As Boolean                  '購入客マスタ全店

    Public gobjPassWord As New mFrmPassWord

    ''' <summary>
    ''' FromArgb with three arguments gives opaque colours. Each gcolB colour is a lighter tint of
    ''' the gcolF colour with the same suffix, e.g. 表示 (40,255,40) against (190,255,190).
    ''' </summary>
    Public gcolF表示 As Color = System.Drawing.Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As Color = System.Drawing.Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As Color = System.Drawing.Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As Color = System.Drawing.Color.FromArgb(0, 130, 255)
    Public gcolB表示 As Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As Color = System.Drawing.Color.FromArgb(190, 255, 255)

    ''' <summary>
    ''' The DataTables start empty with no columns; nothing in this module fills them.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer

    Public gdtbKyaku As New DataTable
    Public gdtbTenpoTotal As New DataTable
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel
    Public gdtbTenpo As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable


    '-2009.10.01
    Public gFrmMs_Get As New mfrmMASTER_GET
    ''' <summary>
    ''' Bounds are written as count minus one: 6 - 1 gives six elements, indexes 0 to 5.
    ''' </summary>
    Public gudtCommandData(6 - 1) As Command項目

    Public gFrmプリント範囲 As New mFrmプリント範囲
    ''' <summary>
    ''' Four elements (0 to 3); the radio-button items use the same チェックボックス項目 type as the check
    ''' boxes.
    ''' </summary>
    Public gudtラジオボックス項目Data(4 - 1) As チェックボックス項目

    ''' <summary>
    ''' Three elements, indexes 0 to 2.
    ''' </summary>
    Public gudtチェックボックス項目Data(3 - 1) As チェックボックス項目

    ''' <summary>
    ''' Twenty-four item definitions, indexes 0 to 23.
    ''' </summary>
    Public gudt項目Data(24 - 1) As 項目


    Public gFrmモニター明細 As New mFrmモニター明細

    '処理日(システム日付)
    Public g日付管理 As New mCls日付管理

    ''' <summary>
    ''' Returns the store name for intCd within the company in gintIni会社. If fncTENPO_Check finds no
    ''' store, the text of message 87 is returned instead, so callers always get display text rather
    ''' than an error.
    ''' </summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        Dim blnExist As Boolean

        ' Stays the result when the store is missing and FncGET_MSG also fails.
        gFnc店舗名称取得 = ""

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .mintCD = intCd
            blnExist = .fncTENPO_Check()
            If blnExist = True Then
                gFnc店舗名称取得 = .mstrTENPO_Name
            Else
                With gobjCommDB
                    ' Message 87 is passed as both arguments; only mstrMsg_1 is used.
                    If .FncGET_MSG(87, 87) = True Then
                        gFnc店舗名称取得 = .mstrMsg_1
                    End If
                End With
            End If
        End With
    End Function
    ''' <summary>
    ''' Same pattern as the store lookup, using the department object and its fncBumon_Check.
    ''' </summary>
    Public Function gFnc部門名称取得(ByVal intCd As Integer) As String
        Dim blnExist As Boolean

        gFnc部門名称取得 = ""

        With gobjBumon
            .mintKaisya = gintIni会社
            .mintCd = intCd
            blnExist = .fncBumon_Check()
            If blnExist = True Then
                gFnc部門名称取得 = .mstrBumon_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        gFnc部門名称取得 = .mstrMsg_1
                    End If
                End With
            End If
        End With
    End Function
    ''' <summary>
    ''' Same pattern again for makers, through fncMaker_Check and mstrMaker_Name.
    ''' </summary>
    Public Function gFncﾒｰｶｰ名称取得(ByVal intCd As Integer) As String
        Dim blnExist As Boolean

        gFncﾒｰｶｰ名称取得 = ""

        With gobjMaker
            .mintKaisya = gintIni会社
            .mintCd = intCd
            blnExist = .fncMaker_Check()
            If blnExist = True Then
                gFncﾒｰｶｰ名称取得 = .mstrMaker_Name
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        gFncﾒｰｶｰ名称取得 = .mstrMsg_1
                    End If
                End With
            End If
        End With
    End Function
    ''' <summary>
    ''' Looks up a product name through slot 0 of the shared product record array, keyed by company,
    ''' store and product code, with the same message-87 fallback.
    ''' </summary>
    Public Function gFnc商品名称取得(ByVal intTenpo As Integer, ByVal lngCd As Long) As String
        Dim blnExist As Boolean

        gFnc商品名称取得 = ""

        With gobjSyohn
            ' Clears the shared records first so the lookup starts from cleared fields rather than
            ' from values left by an earlier call.
            .sub商品_Clear_All()

            .mudtSYOHN(0).mintKAISYA = gintIni会社

            ' Store code 99999 is mapped to store 0 before the lookup, e.g. (99999, 1234) searches
            ' store 0, while (5, 1234) searches store 5.
            If intTenpo = 99999 Then
                .mudtSYOHN(0).mintTENPO = 0
            Else
                .mudtSYOHN(0).mintTENPO = intTenpo
            End If

            ' Only slot 0 is keyed and read; fnc商品_get reports success through its return value.
            .mudtSYOHN(0).mlngCD = lngCd
            blnExist = .fnc商品_get()
            If blnExist = True Then
                gFnc商品名称取得 = .mudtSYOHN(0).mstrNM
            Else
                With gobjCommDB
                    If .FncGET_MSG(87, 87) = True Then
                        gFnc商品名称取得 = .mstrMsg_1
                    End If
                End With
            End If
        End With
    End Function

End Module
