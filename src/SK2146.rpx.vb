''' <summary>
''' This report prints one detail row per row of gdtbMain, grouped by store and department. Rate
''' subtotals are recomputed in each footer, and the header shows the selected print-range
''' conditions.
''' </summary>
Public Class RptSK2146_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    '///////////////////////////////////////////////////////////////
    ' RDLCレポートから移植
    '///////////////////////////////////////////////////////////////

#Region "変数定義"
    ''' <summary>
    ''' This is the cursor into gdtbMain. It starts at 0 and FetchData advances it once per row.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' This counter drives the alternate row shading. DataInitialize and both group footers reset
    ''' it to 0.
    ''' </summary>
    Private mintShadeCnt As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' This count is captured once, when the instance is created, because field initializers run
    ''' before the constructor body. gdtbMain must already hold its rows before New is called. Rows
    ''' added afterwards are never fetched, and an empty table makes the first FetchData end the
    ''' report.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count ''SQLからの取得行数
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    Private mintSeq As Integer
    Private mintTenpo As Integer
    Private mintInitFlag As Integer
    Dim mdecSsir_Ukei_Sub As Decimal
    Dim mdecSsir_Dkei_Sub As Decimal
    Dim mdecSsir_Ukei_Tenpo As Decimal
    Dim mdecSsir_Dkei_Tenpo As Decimal

    ' 構成員
    Private Row_M As DataRow
#End Region

    '///////////////////////////////////////////////////////////////
    ' 未リンクのSection用を仮定義
    '///////////////////////////////////////////////////////////////
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader
    ''' <summary>
    ''' PageHeader is the only section field declared Public. Among these sections, the Handles
    ''' clauses in this class attach only to Detail, GrpFBUMON and GrpFTENPO.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents GrpHBUMON As DataDynamics.ActiveReports.GroupHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents GrpFBUMON As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter
    ''' <summary>
    ''' InitializeReport fills every control field below from its section's Controls collection by
    ''' position, not by name. Each field therefore stays Nothing until that method has run.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private txtH1 As DataDynamics.ActiveReports.TextBox
    Private txtH2 As DataDynamics.ActiveReports.TextBox
    Private TxtH4 As DataDynamics.ActiveReports.TextBox
    Private txtH5 As DataDynamics.ActiveReports.TextBox
    Private txtH6 As DataDynamics.ActiveReports.TextBox
    Private txtH7 As DataDynamics.ActiveReports.TextBox
    Private txtH8 As DataDynamics.ActiveReports.TextBox
    Private txtH9 As DataDynamics.ActiveReports.TextBox
    Private txtH10 As DataDynamics.ActiveReports.TextBox
    Private txtH11 As DataDynamics.ActiveReports.TextBox
    Private txtH12 As DataDynamics.ActiveReports.TextBox
    Private txtH13 As DataDynamics.ActiveReports.TextBox
    Private txtH3 As DataDynamics.ActiveReports.TextBox
    Private txtSyohn As DataDynamics.ActiveReports.TextBox
    Private txtSyohnNM As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Detail_Format reads the Text of lblTenpo, lbltenponm, lblBUMON and lblBUMONNM to build each
    ''' row's bookmark. Removing these labels, or moving them out of the Detail section, breaks that
    ''' method.
    ''' </summary>
    Private lblTenpo As DataDynamics.ActiveReports.Label
    Private lbltenponm As DataDynamics.ActiveReports.Label
    Private txtBUMONNM As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private txtDATE As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' txtRITU and txtDKEI are among the controls hidden in DataInitialize when gintIni下代表示 is 0.
    ''' FetchData still sets the RITU and DKEI fields on every row either way.
    ''' </summary>
    Private txtRITU As DataDynamics.ActiveReports.TextBox
    Private txtDKEI As DataDynamics.ActiveReports.TextBox
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    Private txtUKEI As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtSIZENM As DataDynamics.ActiveReports.TextBox
    Private txtCOLONM As DataDynamics.ActiveReports.TextBox
    Private lblBUMON As DataDynamics.ActiveReports.Label
    Private lblBUMONNM As DataDynamics.ActiveReports.Label
    Private txtHINBAN As DataDynamics.ActiveReports.TextBox
    Private TextBox16 As DataDynamics.ActiveReports.TextBox
    Private Line5 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' The B_ boxes sit in the department footer. GrpFBUMON_Format reads the quantity, cost and
    ''' sales boxes and writes only B_txtRITU; it never reads B_txtUKEI.
    ''' </summary>
    Private B_txtKOSU As DataDynamics.ActiveReports.TextBox
    Private B_txtUKEI As DataDynamics.ActiveReports.TextBox
    Private B_txtURKEI As DataDynamics.ActiveReports.TextBox
    Private B_txtDKEI As DataDynamics.ActiveReports.TextBox
    Private B_txtRITU As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' The T_ boxes are the store-footer counterparts of the B_ boxes, and GrpFTENPO_Format handles
    ''' them in the same way.
    ''' </summary>
    Private T_txtKOSU As DataDynamics.ActiveReports.TextBox
    Private T_txtUKEI As DataDynamics.ActiveReports.TextBox
    Private T_txtURKEI As DataDynamics.ActiveReports.TextBox
    Private T_txtDKEI As DataDynamics.ActiveReports.TextBox
    Private T_txtRITU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    '****************************************
    ' コンストラクタ
    '****************************************
    Public Sub New()
        ' The base constructor runs first and the field initializers run next, so mintDitailMax is
        ' already fixed from gdtbMain by the time InitializeReport is called below.
        MyBase.New()
        ' InitializeReport must run here, before the report starts, because DataInitialize and the
        ' Format handlers use the control fields it assigns and would find Nothing otherwise.
        ' Assigning the WithEvents section fields inside it is also what attaches the Handles
        ' clauses on Detail, GrpFBUMON and GrpFTENPO.
        InitializeReport()
    End Sub

#Region " Section バインド処理 "
    ''' <summary>
    ''' [レイアウトを読み込む]
    ''' </summary>
    ''' <remarks>インスタンス生成時にコード上から呼び出します。</remarks>
    Public Sub InitializeReport()

        ' レイアウトをロード
        Me.LoadLayout(Me.GetType(), "SK2146.RptSK2146_Out.rpx")

        ' レイアウトに定義されているSectionを取得する
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        ' These lookups rely on LoadLayout having run first, because the section names come from
        ' the loaded layout resource. Renaming a section in the .rpx means its name here no longer
        ' matches.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHBUMON = CType(Me.Sections("GrpHBUMON"), DataDynamics.ActiveReports.GroupHeader)
        ' Detail, GrpFBUMON and GrpFTENPO are WithEvents fields, so these assignments are what
        ' connect Detail_Format, GrpFBUMON_Format and GrpFTENPO_Format to the loaded sections.
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFBUMON = CType(Me.Sections("GrpFBUMON"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)

        '****************************************
        ' GrpHead
        '****************************************
        Me.txtHead = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' GrpHead controls are bound by their position in the layout's control list, so the .rpx
        ' order must match these casts: index 0 is a TextBox, indices 1 to 4 are Labels, and so
        ' on. Reordering controls in the designer shifts every later field onto the wrong control,
        ' or raises InvalidCastException where the types differ.
        Me.lblDATE = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        ' lbl1 to lbl10, with their Kara, From and To labels, form ten label sets that sub検索条件設定処理
        ' fills. The layout order interleaves them, so lbl4Kara sits at index 24 before lbl3Kara
        ' at index 25.
        Me.lbl1 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        ' txtH1 to txtH13 receive the column headings in subヘッダー項目設定処理. txtH3 sits last at index
        ' 71, after txtH13, so the field-name order and the index order differ here.
        Me.txtH1 = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.TextBox)
        Me.txtH2 = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.TextBox)
        Me.TxtH4 = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.TextBox)
        Me.txtH5 = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.TextBox)
        Me.txtH6 = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.TextBox)
        Me.txtH7 = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.TextBox)
        Me.txtH8 = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.TextBox)
        Me.txtH9 = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.TextBox)
        Me.txtH10 = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.TextBox)
        Me.txtH11 = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.TextBox)
        Me.txtH12 = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.TextBox)
        Me.txtH13 = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.TextBox)
        Me.txtH3 = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.TextBox)

        '****************************************
        ' Detail
        '****************************************
        Me.txtSyohn = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' The Detail section's 17 controls are bound the same way. The bookmark in Detail_Format
        ' depends on the labels at indices 2, 3, 14 and 15.
        Me.txtSyohnNM = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.lblTenpo = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lbltenponm = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtBUMONNM = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtDATE = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtRITU = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtDKEI = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtURKEI = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtUKEI = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtSIZENM = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtCOLONM = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.lblBUMON = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblBUMONNM = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.txtHINBAN = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.TextBox)

        '****************************************
        ' GrpFBUMON
        '****************************************
        Me.TextBox16 = CType(Me.GrpFBUMON.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' In both group footers, index 0 is a TextBox and index 1 is a Line, followed by the KOSU,
        ' UKEI, URKEI, DKEI and RITU boxes at indices 2 to 6. The footer Format handlers reach
        ' those boxes only through these fields.
        Me.Line5 = CType(Me.GrpFBUMON.Controls(1), DataDynamics.ActiveReports.Line)
        Me.B_txtKOSU = CType(Me.GrpFBUMON.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.B_txtUKEI = CType(Me.GrpFBUMON.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.B_txtURKEI = CType(Me.GrpFBUMON.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.B_txtDKEI = CType(Me.GrpFBUMON.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.B_txtRITU = CType(Me.GrpFBUMON.Controls(6), DataDynamics.ActiveReports.TextBox)

        '****************************************
        ' GrpFTENPO
        '****************************************
        Me.TextBox1 = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' This footer uses the same positional layout as the department footer, with the T_
        ' prefix.
        Me.Line2 = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.Line)
        Me.T_txtKOSU = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.T_txtUKEI = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.T_txtURKEI = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.T_txtDKEI = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.T_txtRITU = CType(Me.GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)

        '****************************************
        ' ReportFooter
        '****************************************
        Me.txtTOTAL_M_ZENNEN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KINGAKU = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KOSU = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_ZENNEN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KINGAKU = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KOSU = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_ZENNEN = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KINGAKU = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KOSU = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.Line)

    End Sub
#End Region

    '****************************************
    ' DataInitialize 開始時処理　（イベント）　
    '****************************************
    Private Sub RptSK2146_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        '****************************************
        ' 検索条件の設定
        '****************************************
        Call sub検索条件設定処理()
        ' Both header routines only change control properties and never touch Fields, so they can
        ' run before the Fields.Add calls below. txtH11 receives its heading text here and is only
        ' hidden afterwards.
        Call subヘッダー項目設定処理()

        '****************************************
        ' 代表下単品表示チェック　2014.05.29　START
        '****************************************
        If gintIni下代表示 = 0 Then
            ' When gintIni下代表示 is 0, the cost header and the cost and rate columns listed below
            ' are hidden. Only these controls are affected.
            txtH11.Visible = False
            txtDKEI.Visible = False
            txtRITU.Visible = False
            ' The footer handlers still read B_txtDKEI and T_txtDKEI after they are hidden,
            ' because the footer rate calculation uses their values whether or not they print.
            B_txtDKEI.Visible = False
            B_txtRITU.Visible = False
            T_txtDKEI.Visible = False
            T_txtRITU.Visible = False

        End If

        '****************************************
        ' 代表下単品表示チェック　2014.05.29　END
        '****************************************

        Me.GrpFTENPO.Visible = True

        '****************************************
        ' データフィールド設定
        '****************************************
        Me.Fields.Add("PGMID")
        ' PGMID, VER, SEQ and HDATE get their values once, at the end of this method, and
        ' FetchData never assigns them. They therefore hold the same values for the whole run.
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("HDATE")
        Me.Fields.Add("TITLE")

        ' FetchData fills the row fields below. TENPO holds the raw store value, while TENPOCD and
        ' HTENPOCD hold its formatted text, which is blank for the total row.
        Me.Fields.Add("TENPO")
        Me.Fields.Add("HTENPOCD")
        Me.Fields.Add("HTENPONM")
        Me.Fields.Add("TENPOCD")
        Me.Fields.Add("TENPONM")
        Me.Fields.Add("SYOHN")
        Me.Fields.Add("SYOHNNM")
        Me.Fields.Add("BUMON")
        Me.Fields.Add("BUMONNM")
        Me.Fields.Add("MAKERNM")
        Me.Fields.Add("HINBAN")
        Me.Fields.Add("SIZENM")
        Me.Fields.Add("COLONM")
        Me.Fields.Add("KOSU")
        Me.Fields.Add("DKEI")
        Me.Fields.Add("UKEI")
        Me.Fields.Add("URKEI")
        Me.Fields.Add("RITU")
        Me.Fields.Add("DATE")
        Me.Fields.Add("B_RITU")
        Me.Fields.Add("T_RITU")

        ' The counter starts at 0 so that the first detail row of the report is shaded.
        mintShadeCnt = 0

        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' SEQ is printed as a plain number without thousands separators.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now() is read only once, when data initialisation runs, so the printed timestamp is the
        ' same on every page however long the run takes.
        Me.Fields("HDATE").Value = Format(Now(), "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' The progress bar maximum is the row count, and FetchData reports the current row against
        ' it.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    '****************************************
    ' FetchData イベント処理
    '****************************************
    Private Sub RptSK2146_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData

        ' Rows.Find takes an array of key values, and here it holds the single store code.
        Dim keyM(0) As Object
        ' intRitu is an Integer, so the Decimal rate is rounded on assignment, and VB rounds a
        ' half to the even neighbour. Sales 2,000 and cost 1,350 give 650 / 2,000 × 100 = 32.5,
        ' printed as 32, while an exact 33.5 prints as 34.
        Dim intRitu As Integer

        '*****************************************
        ' データ終了判定
        '*****************************************
        If mintI > mintDitailMax - 1 Then
            ' With 3 rows, mintDitailMax is 3, so calls with mintI at 0, 1 and 2 fetch rows and
            ' the fourth call, with mintI at 3, ends the report.
            eArgs.EOF = True
            Exit Sub
        End If

        '*****************************************
        ' ブレイク時のクリア処理
        '*****************************************
        Me.Fields("TENPONM").Value = ""

        '*****************************************
        ' データを設定
        '*****************************************
        Dim vdr As DataRow
        ' gdtbMain must keep at least the captured number of rows for the whole run, because this
        ' index is checked only against the count taken at construction.
        vdr = gdtbMain.Rows(Me.mintI)

        ' The title is set on every row from gHeaderTitle, so the group header always shows the
        ' current value.
        Me.Fields("TITLE").Value = gHeaderTitle

        ' The CInt conversions of TENPO below need this column to hold a whole number. The
        ' unformatted value is kept in the TENPO field.
        Me.Fields("TENPO").Value = vdr("TENPO")

        ' Store code 99999 marks the all-store total row. It prints no code and uses the fixed
        ' total caption in place of a looked-up name.
        If CInt(vdr("TENPO")) = 99999 Then '全店合計
            Me.Fields("TENPOCD").Value = ""
            Me.Fields("TENPONM").Value = " 全店合計"
            Me.Fields("HTENPOCD").Value = ""
            Me.Fields("HTENPONM").Value = " 全店合計"
        Else
            ' The "####0" pattern drops leading zeros but keeps a single digit, so store 7 prints
            ' as "7" and store 0 as "0".
            Me.Fields("TENPOCD").Value = Format(vdr("TENPO"), "####0")
            Me.Fields("HTENPOCD").Value = Format(vdr("TENPO"), "####0")
            keyM(0) = CInt(vdr("TENPO"))
            ' Rows.Find needs a primary key on gdtbTenpo; without one it throws. The key array
            ' holds the single store code as an Integer.
            Dim Rows_TEN As DataRow = gFrmプリント範囲.gdtbTenpo.Rows.Find(keyM)
            ' Find returns Nothing when gdtbTenpo has no row with this code, and that case is
            ' handled here rather than failing.
            If Rows_TEN Is Nothing Then
                With gobjCommDB
                    ' A store code missing from gdtbTenpo prints message 87 in place of its name.
                    ' If that message cannot be read, the name fields are not set here.
                    If .FncGET_MSG(87, 87) = True Then
                        Me.Fields("TENPONM").Value = .mstrMsg_1
                        Me.Fields("HTENPONM").Value = .mstrMsg_1
                    End If
                End With
            Else
                ' ToString turns a DBNull name into an empty string, so a store whose NM is null
                ' prints a blank name rather than throwing like the CStr conversions below.
                Me.Fields("TENPONM").Value = Rows_TEN("NM").ToString
                Me.Fields("HTENPONM").Value = Rows_TEN("NM").ToString
            End If
        End If

        ' CLng, CStr, CDec and CInt throw on DBNull, so every column read here must be non-null in
        ' gdtbMain. SYOHN, KOSU, DKEI, UKEI, URKEI and DATE must also convert to numbers.
        Me.Fields("SYOHN").Value = Format(CLng(vdr("SYOHN")), "#0")
        ' SYOHN passes through CLng and "#0", so an item code held as "00123" prints as "123".
        Me.Fields("SYOHNNM").Value = CStr(vdr("SYOHNNM"))
        Me.Fields("BUMON").Value = CStr(vdr("BUMON"))
        Me.Fields("BUMONNM").Value = CStr(vdr("BUMONNM"))
        Me.Fields("MAKERNM").Value = CStr(vdr("MAKERNM"))
        ' HINBAN and the other text columns pass through CStr unchanged, so leading zeros and
        ' spacing are kept as stored.
        Me.Fields("HINBAN").Value = CStr(vdr("HINBAN"))
        Me.Fields("SIZENM").Value = CStr(vdr("SIZENM"))
        Me.Fields("COLONM").Value = CStr(vdr("COLONM"))

        ' The amounts are stored as formatted strings with thousands separators. The footer code
        ' reads its totals back through CDec.
        Me.Fields("KOSU").Value = Format(CDec(vdr("KOSU")), "#,##0")
        ' The "#,##0" pattern groups thousands and shows no fraction, so 1234567 prints as
        ' "1,234,567" and −1200 as "-1,200".
        Me.Fields("DKEI").Value = Format(CDec(vdr("DKEI")), "#,##0")
        Me.Fields("UKEI").Value = Format(CDec(vdr("UKEI")), "#,##0")
        Me.Fields("URKEI").Value = Format(CDec(vdr("URKEI")), "#,##0")
        ' The rate and the date are printed only for a positive quantity. For zero or negative
        ' quantities the "#" pattern turns 0 into an empty string, so both columns print blank.
        If CDec(vdr("KOSU")) > 0 Then
            ' A zero sales amount would divide by zero, so it forces the rate to 0. A zero cost
            ' also gives 0 here rather than 100, so a row with no cost recorded does not show a
            ' full margin.
            If CDec(vdr("DKEI")) = 0 Or CDec(vdr("URKEI")) = 0 Then
                ' With sales 500 and cost 0, this branch sets the rate to 0, and "#0" prints it as
                ' "0". A non-positive quantity prints a blank instead.
                intRitu = 0
            Else
                ' The margin rate is sales minus cost over sales, times 100. Assigning the Decimal
                ' result to an Integer rounds it, so sales 3,000 and cost 1,985 give 1,015 / 3,000
                ' × 100 = 33.83, printed as 34. Sales 12,000 and cost 8,400 give exactly 30.
                intRitu = ((CDec(vdr("URKEI")) - CDec(vdr("DKEI"))) / CDec(vdr("URKEI"))) * 100
            End If
            ' A loss gives a negative rate: sales 2,000 and cost 2,500 give −500 / 2,000 × 100 =
            ' −25, printed as "-25".
            Me.Fields("RITU").Value = Format(intRitu, "#0")
            ' The date is converted with CInt and formatted with "#". Leading zeros are dropped
            ' and a 0 date prints blank.
            Me.Fields("DATE").Value = Format(CInt(vdr("DATE")), "#")
        Else
            Me.Fields("RITU").Value = Format(0, "#")
            Me.Fields("DATE").Value = Format(0, "#")
        End If
        ' The cursor advances only after every field of the row is set. The progress bar is then
        ' updated against the maximum set in DataInitialize.
        mintI = mintI + 1
        ' mcntFPintPbar(1) therefore runs from 1 up to mintDitailMax and reaches the maximum
        ' exactly on the last row.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        ' Setting EOF to False on each call tells the engine that a record is ready, so a detail
        ' row is produced from the fields just assigned.
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' mintShadeCnt is shared with the two footer handlers, which reset it. This handler only reads
    ''' it and increments it once per formatted detail row.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The backslash nests the department bookmark under its store bookmark in the bookmark
        ' tree. The labels supply the store code and name and the department code and name.
        Detail.AddBookmark("(店舗：" & lblTenpo.Text & ")" & lbltenponm.Text & "\(部門：" & lblBUMON.Text & ")" & lblBUMONNM.Text)
        ' Even counter values are shaded and odd ones are not. A group's rows therefore alternate
        ' shaded, plain, shaded, starting after each reset to 0.
        If mintShadeCnt Mod 2 = 0 Then
            Detail.BackColor = Color.Gainsboro
        Else
            ' Assigning Nothing to a Color gives its default value, Color.Empty, so unshaded rows
            ' get no fill colour set by this code.
            Detail.BackColor = Nothing
        End If
        mintShadeCnt += 1
    End Sub


    '****************************************
    ' ヘッダー項目設定処理
    '****************************************
    Private Sub subヘッダー項目設定処理()

        Dim idx As Integer

        ' Every column heading is taken from entry 1 of gudt帳票ヘッダー項目Data.
        idx = 1

        ' 見出しの設定
        With Me
            ' All thirteen heading boxes are overwritten on every run with entry 1's names, so any
            ' heading text typed into the layout is replaced.
            .txtH1.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm1
            .txtH2.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm2
            .txtH3.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm3
            .TxtH4.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm4
            .txtH5.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm5
            .txtH6.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm6
            .txtH7.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm7
            .txtH8.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm8
            .txtH9.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm9
            .txtH10.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm10
            ' txtH11 gets its text even when DataInitialize hides it afterwards. Changing the hide
            ' rule therefore only needs the Visible setting there.
            .txtH11.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm11
            .txtH12.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm12
            .txtH13.Text = gudt帳票ヘッダー項目Data(idx).mstrHeaderNm13
        End With

    End Sub

    ''' <summary>
    ''' This builds the print-range lines in the group header from the print-range form. The first
    ''' loop copies the From and To texts of the flagged items into udtFromTo in item order. The
    ''' second loop shows label set k for each flagged item whose mintIndex is k, and takes the
    ''' values from udtFromTo(k).
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim idx As Integer
        Dim i As Integer
        ' The array starts with one element. Slot 0 stays empty and filled entries begin at index
        ' 1.
        Dim udtFromTo(0) As FromToData

        ' idx counts the flagged items seen so far and also serves as the array's upper bound. If
        ' only the store and date items are flagged, the loop ends with idx 2, the store in slot 1
        ' and the date in slot 2.
        i = 0
        idx = 0

        ' This pass packs only the flagged items, in fixed item order 1 to 15. udtFromTo(n) holds
        ' the n-th flagged item's From and To, and slot 0 is never filled.
        For i = 1 To 15
            ' The Select maps each fixed item number to its pair of text boxes on the print-range
            ' form. Item numbers here are positions in gudt項目Data, not the mintIndex used in the
            ' second loop.
            Select Case i
                Case 1
                    ' 店舗From〜To
                    If gFrmプリント範囲.gudt項目Data(1).mintFlag = 1 Then
                        idx = idx + 1
                        ' ReDim Preserve grows the array by one and keeps the entries already
                        ' copied, so slot idx is new and empty until its From and To are set.
                        ReDim Preserve udtFromTo(idx)
                        ' Texts are copied exactly as they stand in the form, blank boxes
                        ' included, so a flagged item with an empty From still takes a slot.
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt店舗From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt店舗To.Text
                    End If
                Case 2
                    ' 年月From〜To
                    If gFrmプリント範囲.gudt項目Data(2).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt年月From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt年月To.Text
                    End If
                Case 3
                    ' 日付From〜To
                    If gFrmプリント範囲.gudt項目Data(3).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        ' Date range texts are copied as plain strings. Nothing here parses or
                        ' checks them, so the header shows exactly what the form holds.
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt日付From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt日付To.Text
                    End If
                Case 4
                    ' 大分類From〜To
                    If gFrmプリント範囲.gudt項目Data(4).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt大分類From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt大分類To.Text
                    End If
                Case 5
                    ' 分類From〜To
                    If gFrmプリント範囲.gudt項目Data(5).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt分類From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt分類To.Text
                    End If
                Case 6
                    ' 部門From〜To
                    If gFrmプリント範囲.gudt項目Data(6).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt部門From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt部門To.Text
                    End If
                Case 7
                    ' 仕入先From〜To
                    If gFrmプリント範囲.gudt項目Data(7).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt仕入先From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt仕入先To.Text
                    End If
                Case 8
                    ' メーカーFrom〜To
                    If gFrmプリント範囲.gudt項目Data(8).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txtメーカーFrom.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txtメーカーTo.Text
                    End If
                Case 9
                    ' 商品From〜To
                    If gFrmプリント範囲.gudt項目Data(9).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt商品From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt商品To.Text
                    End If
                Case 10
                    ' 得意先From〜To
                    If gFrmプリント範囲.gudt項目Data(10).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt得意先From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt得意先To.Text
                    End If
                Case 11
                    ' 担当者From〜To
                    If gFrmプリント範囲.gudt項目Data(11).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt担当者From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt担当者To.Text
                    End If
                Case 12
                    ' クラスFrom〜To
                    If gFrmプリント範囲.gudt項目Data(12).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txtクラスFrom.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txtクラスTo.Text
                    End If
                Case 13
                    ' 委託From〜To
                    If gFrmプリント範囲.gudt項目Data(13).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txt委託From.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txt委託To.Text
                    End If
                Case 14
                    ' レポートFrom〜To
                    If gFrmプリント範囲.gudt項目Data(14).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txtレポートFrom.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txtレポートTo.Text
                    End If
                Case 15
                    ' レジFrom〜To
                    If gFrmプリント範囲.gudt項目Data(15).mintFlag = 1 Then
                        idx = idx + 1
                        ReDim Preserve udtFromTo(idx)
                        udtFromTo(idx).strFrom = gFrmプリント範囲.txtレジFrom.Text
                        udtFromTo(idx).strTo = gFrmプリント範囲.txtレジTo.Text
                    End If
            End Select
        Next
        ' This pass places each item by its mintIndex and reads udtFromTo(k) for label set k. Only
        ' indices 1 to 10 have labels, so items 11 to 15 are never shown in the header.
        For i = 1 To 15
            ' The loop variable i picks the item, but mintIndex picks both the label set and the
            ' udtFromTo slot. If item 6 is flagged with mintIndex 2, lbl2 shows item 6's name and
            ' lbl2From shows udtFromTo(2).strFrom. The slot for label set k is filled only when at
            ' least k items were flagged.
            Select Case gFrmプリント範囲.gudt項目Data(i).mintIndex
                ' A mintIndex outside 1 to 10, including 0, matches no Case, so that item adds
                ' nothing to the header even when flagged.
                Case 1
                    ' 店舗From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        ' The "〜" separator and the To value are shown only for items whose
                        ' mintToTxtFlag is 1. Otherwise only the item name and its From value
                        ' appear.
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            ' Kara and To labels are only ever made visible here, never hidden, so
                            ' their state when no To value applies comes from the layout.
                            lbl1Kara.Visible = True
                            lbl1To.Visible = True
                            lbl1To.Text = udtFromTo(1).strTo
                        End If
                        lbl1.Visible = True
                        lbl1From.Visible = True
                        ' Asterisks in the item name are removed before it is printed.
                        lbl1.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl1From.Text = udtFromTo(1).strFrom
                    End If
                ' If two flagged items share a mintIndex, the one with the higher i is handled
                ' later and its name overwrites the label. The From and To values still come from
                ' the same slot.
                Case 2
                    ' 年月From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl2Kara.Visible = True
                            lbl2To.Visible = True
                            ' Each case reads the slot whose number matches its label set, here 2,
                            ' and never slot i.
                            lbl2To.Text = udtFromTo(2).strTo
                        End If
                        lbl2.Visible = True
                        lbl2From.Visible = True
                        lbl2.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl2From.Text = udtFromTo(2).strFrom
                    End If
                Case 3
                    ' 日付From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl3Kara.Visible = True
                            lbl3To.Visible = True
                            ' Because the slot is chosen by label-set number, label set 3 always
                            ' shows the values of the third flagged item in item order.
                            lbl3To.Text = udtFromTo(3).strTo
                        End If
                        lbl3.Visible = True
                        lbl3From.Visible = True
                        lbl3.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl3From.Text = udtFromTo(3).strFrom
                    End If
                Case 4
                    ' 大分類From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl4Kara.Visible = True
                            lbl4To.Visible = True
                            lbl4To.Text = udtFromTo(4).strTo
                        End If
                        lbl4.Visible = True
                        lbl4From.Visible = True
                        lbl4.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl4From.Text = udtFromTo(4).strFrom
                    End If
                Case 5
                    ' 分類From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl5Kara.Visible = True
                            lbl5To.Visible = True
                            lbl5To.Text = udtFromTo(5).strTo
                        End If
                        lbl5.Visible = True
                        lbl5From.Visible = True
                        lbl5.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl5From.Text = udtFromTo(5).strFrom
                    End If
                Case 6
                    ' 部門From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl6Kara.Visible = True
                            lbl6To.Visible = True
                            lbl6To.Text = udtFromTo(6).strTo
                        End If
                        lbl6.Visible = True
                        lbl6From.Visible = True
                        lbl6.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl6From.Text = udtFromTo(6).strFrom
                    End If
                Case 7
                    ' 仕入先From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl7Kara.Visible = True
                            lbl7To.Visible = True
                            lbl7To.Text = udtFromTo(7).strTo
                        End If
                        lbl7.Visible = True
                        lbl7From.Visible = True
                        lbl7.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl7From.Text = udtFromTo(7).strFrom
                    End If
                Case 8
                    ' メーカーFrom〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl8Kara.Visible = True
                            lbl8To.Visible = True
                            lbl8To.Text = udtFromTo(8).strTo
                        End If
                        lbl8.Visible = True
                        lbl8From.Visible = True
                        lbl8.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl8From.Text = udtFromTo(8).strFrom
                    End If
                Case 9
                    ' 商品From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl9Kara.Visible = True
                            lbl9To.Visible = True
                            lbl9To.Text = udtFromTo(9).strTo
                        End If
                        lbl9.Visible = True
                        lbl9From.Visible = True
                        lbl9.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl9From.Text = udtFromTo(9).strFrom
                    End If
                Case 10
                    ' 得意先From〜To
                    If gFrmプリント範囲.gudt項目Data(i).mintFlag = 1 Then
                        If gFrmプリント範囲.gudt項目Data(i).mintToTxtFlag = 1 Then
                            lbl10Kara.Visible = True
                            lbl10To.Visible = True
                            lbl10To.Text = udtFromTo(10).strTo
                        End If
                        lbl10.Visible = True
                        lbl10From.Visible = True
                        lbl10.Text = Replace(gFrmプリント範囲.gudt項目Data(i).mstrName, "*", "")
                        lbl10From.Text = udtFromTo(10).strFrom
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' B_txtKOSU, B_txtDKEI and B_txtURKEI are read through CDec of their Value, so each must hold
    ''' a number or numeric text such as "1,234" when this runs.
    ''' </summary>
    Private Sub GrpFBUMON_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFBUMON.Format
        ' The department rate is recomputed from the department totals rather than averaged from
        ' row rates. Rows with sales 1,000 / cost 500 and sales 3,000 / cost 2,700 give (4,000 −
        ' 3,200) / 4,000 × 100 = 20, not the average of 50 and 10. The same zero checks and
        ' rounding as the detail rows apply.
        If CDec(B_txtKOSU.Value) > 0 Then
            ' intRitu is a local Integer, so the footer rate is rounded the same way as the detail
            ' rate, with halves going to the even neighbour.
            Dim intRitu As Integer

            ' Or does not short-circuit, so both boxes are converted even when the cost is already
            ' 0.
            If CDec(B_txtDKEI.Value) = 0 Or CDec(B_txtURKEI.Value) = 0 Then
                intRitu = 0
            Else
                intRitu = ((CDec(B_txtURKEI.Value) - CDec(B_txtDKEI.Value)) / CDec(B_txtURKEI.Value)) * 100
            End If
            ' B_txtRITU is written only for a positive quantity. For zero or negative totals the
            ' box keeps whatever value it already holds, whereas the detail rate is blanked.
            B_txtRITU.Text = Format(intRitu, "#0")
        End If
        ' The shading counter is reset at the end of each department. The next department's first
        ' detail row is therefore shaded, whatever the previous department's row count.
        mintShadeCnt = 0
    End Sub

    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        ' The store rate is computed from store totals, in the same way as the department rate.
        If CDec(T_txtKOSU.Value) > 0 Then
            Dim intRitu As Integer

            ' Both conversions run here too, and a store whose total cost is 0 prints a rate of 0.
            If CDec(T_txtDKEI.Value) = 0 Or CDec(T_txtURKEI.Value) = 0 Then
                intRitu = 0
            Else
                ' Store totals combine all of the store's departments. Departments with sales
                ' 4,000 / cost 3,200 and sales 6,000 / cost 3,000 give (10,000 − 6,200) / 10,000 ×
                ' 100 = 38, not the mean of their rates 20 and 50.
                intRitu = ((CDec(T_txtURKEI.Value) - CDec(T_txtDKEI.Value)) / CDec(T_txtURKEI.Value)) * 100
            End If
            ' As in the department footer, T_txtRITU is left untouched when the store quantity is
            ' not positive.
            T_txtRITU.Text = Format(intRitu, "#0")
        End If
        ' The shading counter is also reset at the end of each store, for the same reason as the
        ' department footer.
        mintShadeCnt = 0
    End Sub

End Class
