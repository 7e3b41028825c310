Namespace Frmプリント範囲

    ''' <summary>
    ''' Print-range form. The host fills the definition arrays, the header panel (CntHP) and the
    ''' function panel (CntFP) and shows it as a dialog. On load the items switched on are laid out
    ''' at their positions with their starting values, with the check and radio groups switched on;
    ''' once shown Frmプリント範囲_ShownGo is raised. Keys 1, 5, 6, 7, 8 and 17 raise
    ''' Frmプリント範囲_Out (5-8 after the entry check, whose result is in mblnERR_On); 3 中止 and
    ''' 13 担当者 are handled here.
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure Command項目
            Public mstrConnand As String
        End Structure

        ''' <summary>A check or radio group: the box, then six options (flag, X, Y, label, checked).</summary>
        Public Structure チェックボックス項目
            ''' <summary>
            ''' Only 1 shows the group; any other value leaves it off the form.
            ''' </summary>
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            ''' <summary>
            ''' These flags decide whether an option is placed. The _Chk flags below set its checked
            ''' state whether it is placed or not.
            ''' </summary>
            Public mblnchkNm1Flag As Boolean
            Public mblnchkNm2Flag As Boolean
            Public mblnchkNm3Flag As Boolean
            Public mblnchkNm4Flag As Boolean
            Public mblnchkNm5Flag As Boolean
            Public mblnchkNm6Flag As Boolean
            Public mintchkNm1_X As Integer
            Public mintchkNm2_X As Integer
            Public mintchkNm3_X As Integer
            Public mintchkNm4_X As Integer
            Public mintchkNm5_X As Integer
            Public mintchkNm6_X As Integer
            Public mintchkNm1_Y As Integer
            Public mintchkNm2_Y As Integer
            Public mintchkNm3_Y As Integer
            Public mintchkNm4_Y As Integer
            Public mintchkNm5_Y As Integer
            Public mintchkNm6_Y As Integer
            Public mstrchkNm1 As String
            Public mstrchkNm2 As String
            Public mstrchkNm3 As String
            Public mstrchkNm4 As String
            Public mstrchkNm5 As String
            Public mstrchkNm6 As String
            Public mblnchkNm1_Chk As Boolean
            Public mblnchkNm2_Chk As Boolean
            Public mblnchkNm3_Chk As Boolean
            Public mblnchkNm4_Chk As Boolean
            Public mblnchkNm5_Chk As Boolean
            Public mblnchkNm6_Chk As Boolean
        End Structure

        ''' <summary>One entry item of the definition file (fields in the order of Xml名称).</summary>
        Public Structure 項目
            Public mstrName As String
            ''' <summary>
            ''' 1 shows the item. Its starting values go into the boxes either way.
            ''' </summary>
            Public mintFlag As Integer
            Public mintKey As Integer
            Public mintPosX As Integer
            Public mintPosY As Integer
            ''' <summary>
            ''' Sets the tab order: the From box gets mintIndex * 2 and the To box mintIndex * 2 +
            ''' 1.
            ''' </summary>
            Public mintIndex As Integer
            ''' <summary>
            ''' 1 lets Tab and Enter stop on the item's boxes.
            ''' </summary>
            Public mintTabStop As Integer
            Public mintHome As Integer
            Public mintOrder As Integer
            Public mintNoteFlag As Integer
            Public mstrNoteContents As String
            ''' <summary>
            ''' 1 adds a To box after "～"; any other value leaves the item as a single From box.
            ''' </summary>
            Public mintToTxtFlag As Integer
            Public mstrInitFrom As String
            Public mstrInitTo As String
            ''' <summary>
            ''' Starting values for every item but the date item, which starts at today.
            ''' </summary>
            Public mlngInitFrom As Long
            Public mlngInitTo As Long
            ''' <summary>
            ''' Shift_JIS byte limit for both boxes; it also sets their width.
            ''' </summary>
            Public mintNnsMaxByte As Integer
            Public mintCopyFlag As Integer
            ''' <summary>
            ''' Guide text shown on the panel's message line while a box of this item has the focus.
            ''' </summary>
            Public mstrMemo1 As String
            Public mstrMemo2 As String
        End Structure

        ''' <summary>
        ''' Carries the key number: 1, 5-8 or 17.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' Raised after the first entry box has the focus.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()

        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mstr画面定義_File As String

        ''' <summary>
        ''' The host fills these before showing the form. Items and groups are read by number
        ''' starting at 1, so gudt項目Data needs elements up to 15, the check data up to 2 and the
        ''' radio data up to 3.
        ''' </summary>
        Public gudtCommandData() As Command項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudt項目Data() As 項目

        Public CntHP As New cntHeadPanel.cntHeadPanel
        Public CntFP As New cntFkeyPanel.cntFkeyPanel
        ''' <summary>Keys 1-24 that act (F1-F12, Shift+F1-F12 = 13-24).</summary>
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' Operator code: first taken from the settings, then replaced through key 13.
        ''' </summary>
        Public glngIni担当者 As Long
        ''' <summary>True when the last entry check before keys 5-8 found a wrong entry.</summary>
        Public mblnERR_On As Boolean

        ''' <summary>
        ''' The first two options of check group 1, open to the host. They are the same objects as
        ''' mchk(1, 1) and mchk(1, 2).
        ''' </summary>
        Public chk1_1 As CheckBox
        Public chk1_2 As CheckBox

        ''' <summary>
        ''' From and To boxes of each item; mtxtFrom and mtxtTo hold them in item order 1-15.
        ''' </summary>
        Public txt店舗From As New NnsTextBox.NnsTextBox
        Public txt店舗To As New NnsTextBox.NnsTextBox
        Public txt年月From As New NnsTextBox.NnsTextBox
        Public txt年月To As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox
        Public txt日付To As New NnsTextBox.NnsTextBox
        Public txt大分類From As New NnsTextBox.NnsTextBox
        Public txt大分類To As New NnsTextBox.NnsTextBox
        Public txt分類From As New NnsTextBox.NnsTextBox
        Public txt分類To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox
        Public txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox
        Public txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox
        Public txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt商品From As New NnsTextBox.NnsTextBox
        Public txt商品To As New NnsTextBox.NnsTextBox
        Public txt得意先From As New NnsTextBox.NnsTextBox
        Public txt得意先To As New NnsTextBox.NnsTextBox
        Public txt担当者From As New NnsTextBox.NnsTextBox
        Public txt担当者To As New NnsTextBox.NnsTextBox
        Public txtクラスFrom As New NnsTextBox.NnsTextBox
        Public txtクラスTo As New NnsTextBox.NnsTextBox
        Public txt委託From As New NnsTextBox.NnsTextBox
        Public txt委託To As New NnsTextBox.NnsTextBox
        Public txtレポートFrom As New NnsTextBox.NnsTextBox
        Public txtレポートTo As New NnsTextBox.NnsTextBox
        Public txtレジFrom As New NnsTextBox.NnsTextBox
        Public txtレジTo As New NnsTextBox.NnsTextBox

        ''' <summary>Masters of the company: primary key CD, name in NM.</summary>
        Public gdtbTenpo As New DataTable
        Public gdtbBumon As New DataTable
        Public gdtbMaker As New DataTable

        ''' <summary>
        ''' Items are numbered 1 to this value. Arrays sized with it run 0-15, and slot 0 is unused.
        ''' </summary>
        Private Const C_項目数 As Integer = 15
        ''' <summary>
        ''' Item number of the date item, which is started and checked as a date instead of a
        ''' number.
        ''' </summary>
        Private Const C_日付 As Integer = 3

        ' 項目番号（1-15）順の入力ボックス
        Private mtxtFrom(C_項目数) As NnsTextBox.NnsTextBox
        Private mtxtTo(C_項目数) As NnsTextBox.NnsTextBox
        ''' <summary>
        ''' Kept so that 中止 can restore the boxes; filled in sub項目_Layout.
        ''' </summary>
        Private mstrInitFrom(C_項目数) As String   '開始値
        Private mstrInitTo(C_項目数) As String
        ' チェック (グループ1-2)、ラジオ (グループ1-3) の選択肢 1-6
        Private mchk(2, 6) As CheckBox
        ''' <summary>
        ''' Indexed (group, option); row 0 and column 0 stay Nothing.
        ''' </summary>
        Private mrdo(3, 6) As RadioButton

        Public Sub New()
            Dim i, j As Integer
            Me.Font = New Font("IPAGothic", 11.0F)
            Me.ClientSize = New Size(1000, 700)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            ' Lets OnKeyDown see F-keys and Enter before the focused box does.
            Me.KeyPreview = True

            CntHP.Dock = DockStyle.Top
            CntFP.Dock = DockStyle.Bottom
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)
            ' Panel clicks take the same path as keyboard F-keys, including the Fkey check.
            AddHandler CntFP.cntFP_Click, AddressOf subFkey_Exec

            ' Element 0 is Nothing so that the index equals the item number.
            mtxtFrom = New NnsTextBox.NnsTextBox() {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From,
                txt仕入先From, txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom}
            mtxtTo = New NnsTextBox.NnsTextBox() {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To,
                txt仕入先To, txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo}
            For i = 1 To C_項目数
                ' Tag carries the item number for subTxt_Enter.
                mtxtFrom(i).Tag = i
                mtxtTo(i).Tag = i
                AddHandler mtxtFrom(i).Enter, AddressOf subTxt_Enter
                AddHandler mtxtTo(i).Enter, AddressOf subTxt_Enter
            Next
            For i = 1 To 6
                For j = 1 To 2
                    mchk(j, i) = New CheckBox
                    mchk(j, i).AutoSize = True
                Next
                For j = 1 To 3
                    mrdo(j, i) = New RadioButton
                    mrdo(j, i).AutoSize = True
                Next
            Next
            chk1_1 = mchk(1, 1)
            chk1_2 = mchk(1, 2)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            glngIni担当者 = CType(gobjCommDB.Xml初期設定.Xml担当者, Long)
            '----------------------------------
            ' 店舗・部門・メーカー マスタ読込
            '----------------------------------
            subMaster_Load(gdtbTenpo, "ms_tenpo")
            subMaster_Load(gdtbBumon, "ms_bumon")
            subMaster_Load(gdtbMaker, "ms_maker")

            ' Item boxes are placed before the groups; both need the host's definition arrays
            ' already filled.
            sub項目_Layout()
            subGroup_Layout()
            ' Called last, so the form's Load handlers see the loaded masters and the laid-out
            ' controls.
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            ' Focus is set after the base call, when the form is visible and can take it. ShownGo
            ' follows, so the host's handler runs with the first box already active.
            MyBase.OnShown(e)
            subFocus_First()
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        ''' <summary>Loads code (CD, the key) and name (NM) of one master for the company.</summary>
        Private Sub subMaster_Load(ByVal dtb As DataTable, ByVal strTable As String)
            ' Reset drops the old columns and rows, so loading a table again adds no duplicate
            ' columns.
            dtb.Reset()
            dtb.Columns.Add("CD", GetType(Integer))
            dtb.Columns.Add("NM", GetType(String))
            ' The primary key on CD lets a name be looked up with Rows.Find(code).
            dtb.PrimaryKey = New DataColumn() {dtb.Columns("CD")}
            ' The aliases make the result columns match CD and NM, so Fill writes into the typed
            ' columns declared above.
            Dim cmd As New OracleCommand("SELECT cd AS ""CD"", nm AS ""NM"" FROM " & strTable & " WHERE kaisya = :kaisya ORDER BY cd", mcnnMate)
            ' Rows are limited to the company from the settings; the value is bound as a
            ' parameter, not pasted into the SQL text.
            cmd.Parameters.AddWithValue(":kaisya", CType(gobjCommDB.Xml初期設定.Xml会社, Integer))
            Dim adp As New OracleDataAdapter(cmd)
            adp.Fill(dtb)
        End Sub

        ''' <summary>
        ''' Places items 1-15 switched on: name, From box and (ToTxtFlag = 1) a To box, with byte
        ''' limits, starting values and tab order. Single-store mode fixes the store box.
        ''' </summary>
        Private Sub sub項目_Layout()
            Dim i As Integer
            ' Any value other than 99999 fixes the store item to that one store.
            Dim int処理店舗 As Integer = CType(gobjCommDB.Xml初期設定.Xml処理店舗, Integer)
            For i = 1 To C_項目数
                With gudt項目Data(i)
                    mtxtFrom(i).mintNnsMaxByte = .mintNnsMaxByte
                    mtxtTo(i).mintNnsMaxByte = .mintNnsMaxByte
                    If i = C_日付 Then
                        ' The date item starts at today for both ends and ignores mlngInitFrom and
                        ' mlngInitTo.
                        mstrInitFrom(i) = Format(Today, "yyyy/MM/dd")
                        mstrInitTo(i) = mstrInitFrom(i)
                    Else
                        ' Format "0" gives plain digits, e.g. 120 becomes "120".
                        mstrInitFrom(i) = Format(.mlngInitFrom, "0")
                        mstrInitTo(i) = Format(.mlngInitTo, "0")
                    End If
                    Dim blnTo As Boolean = (.mintToTxtFlag = 1)
                    If i = 1 And int処理店舗 <> 99999 Then
                        ' 個別店舗：その店舗で固定
                        mstrInitFrom(i) = Format(int処理店舗, "0")
                        mstrInitTo(i) = mstrInitFrom(i)
                        ' A disabled store box is passed over by fnc入力チェック and subFocus_First, and
                        ' no To box is placed for it.
                        mtxtFrom(i).Enabled = False
                        blnTo = False
                    End If
                    ' The text is set even for items that are not shown, so sub中止 restores every
                    ' box the same way.
                    mtxtFrom(i).Text = mstrInitFrom(i)
                    mtxtTo(i).Text = mstrInitTo(i)
                    ' For items not switched on, the loop stops here and adds no label or boxes.
                    If .mintFlag <> 1 Then Continue For

                    ' About 9 pixels per byte plus 14: 6 bytes give 68, and 2 bytes give 32, which
                    ' is raised to 40.
                    Dim intW As Integer = Math.Max(40, .mintNnsMaxByte * 9 + 14)
                    Dim lbl As New Label
                    lbl.AutoSize = False
                    lbl.TextAlign = ContentAlignment.MiddleRight
                    lbl.Text = .mstrName.Trim(" "c, "　"c)
                    ' The name is right-aligned in 192 pixels and ends 8 pixels before the From
                    ' box.
                    lbl.Bounds = New Rectangle(.mintPosX - 200, .mintPosY, 192, 26)
                    Me.Controls.Add(lbl)
                    subTxt_Add(mtxtFrom(i), .mintPosX, .mintPosY, intW, .mintIndex * 2, .mintTabStop = 1)
                    If blnTo Then
                        Dim lblKara As New Label
                        lblKara.AutoSize = True
                        lblKara.Text = "～"
                        lblKara.Location = New Point(.mintPosX + intW + 6, .mintPosY + 3)
                        Me.Controls.Add(lblKara)
                        ' The To box starts 34 pixels after the From box, which leaves room for
                        ' "～" at 6 pixels.
                        subTxt_Add(mtxtTo(i), .mintPosX + intW + 34, .mintPosY, intW, .mintIndex * 2 + 1, .mintTabStop = 1)
                    End If
                End With
            Next
        End Sub

        Private Sub subTxt_Add(ByVal txt As NnsTextBox.NnsTextBox, ByVal intX As Integer, ByVal intY As Integer, ByVal intW As Integer, ByVal intTab As Integer, ByVal blnTab As Boolean)
            txt.Bounds = New Rectangle(intX, intY, intW, 26)
            txt.TabIndex = intTab
            ' With TabStop False, Tab and Enter (SelectNextControl with tabStopOnly) skip the box,
            ' but a click still focuses it.
            txt.TabStop = blnTab
            Me.Controls.Add(txt)
        End Sub

        ''' <summary>
        ''' Check groups 1-2 and radio groups 1-3 switched on become group boxes with their flagged
        ''' options; every option takes its checked state from its _Chk flag, shown or not.
        ''' </summary>
        Private Sub subGroup_Layout()
            Dim i As Integer
            For i = 1 To 2
                ' Group boxes take tab indexes 101-102 (check) and 111-113 (radio). Element 0 of
                ' the option array is Nothing so the index equals the option number.
                subGroup_Add(gudtチェックボックス項目Data(i), New ButtonBase() {Nothing, mchk(i, 1), mchk(i, 2), mchk(i, 3), mchk(i, 4), mchk(i, 5), mchk(i, 6)}, 100 + i)
            Next
            For i = 1 To 3
                subGroup_Add(gudtラジオボックス項目Data(i), New ButtonBase() {Nothing, mrdo(i, 1), mrdo(i, 2), mrdo(i, 3), mrdo(i, 4), mrdo(i, 5), mrdo(i, 6)}, 110 + i)
            Next
            ' Runs after the group boxes exist, so each option's state is set after it is placed.
            subGroup_Check()
        End Sub

        Private Sub subGroup_Add(ByVal udt As チェックボックス項目, ByVal btn() As ButtonBase, ByVal intTab As Integer)
            Dim j As Integer
            ' When a group is not switched on, its options are not placed, yet subGroup_Check
            ' still sets their checked state.
            If udt.mintFlag <> 1 Then Exit Sub
            Dim gbx As New GroupBox
            gbx.Text = udt.mstrGbxNm.Trim(" "c, "　"c)
            gbx.Bounds = New Rectangle(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
            gbx.TabIndex = intTab
            For j = 1 To 6
                ' Builds field names such as "mblnchkNm3Flag" for option 3 and reads them through
                ' fnc選択肢.
                If fnc選択肢(udt, "mblnchkNm" & j & "Flag") Then
                    btn(j).Text = CStr(fnc選択肢(udt, "mstrchkNm" & j)).Trim(" "c, "　"c)
                    btn(j).Location = New Point(fnc選択肢(udt, "mintchkNm" & j & "_X"), fnc選択肢(udt, "mintchkNm" & j & "_Y"))
                    ' Tab order inside the group follows the option number.
                    btn(j).TabIndex = j
                    gbx.Controls.Add(btn(j))
                End If
            Next
            Me.Controls.Add(gbx)
        End Sub

        ''' <summary>Sets every check and radio option from its _Chk flag.</summary>
        Private Sub subGroup_Check()
            Dim i, j As Integer
            For j = 1 To 6
                For i = 1 To 2
                    ' Each j covers the same option number in every group. For example, j = 2 and
                    ' i = 1 read mblnchkNm2_Chk of check group 1.
                    mchk(i, j).Checked = fnc選択肢(gudtチェックボックス項目Data(i), "mblnchkNm" & j & "_Chk")
                Next
                For i = 1 To 3
                    mrdo(i, j).Checked = fnc選択肢(gudtラジオボックス項目Data(i), "mblnchkNm" & j & "_Chk")
                Next
            Next
        End Sub

        ''' <summary>One field of a group definition by name (options 1-6 share a name pattern).</summary>
        Private Function fnc選択肢(ByVal udt As チェックボックス項目, ByVal strField As String) As Object
            ' Reflection reads a public field by name from a boxed copy of the structure. A name
            ' that is not a field of チェックボックス項目 makes GetField return Nothing, and the call then
            ' throws.
            Return GetType(チェックボックス項目).GetField(strField).GetValue(udt)
        End Function

        ''' <summary>Focus on the first entry box that can take it.</summary>
        Private Sub subFocus_First()
            Dim i As Integer
            Dim txtFirst As NnsTextBox.NnsTextBox = Nothing
            For i = 1 To C_項目数
                ' Parent Is Me means the box was placed, so hidden items and the fixed store box
                ' are passed over. Among the rest, the lowest TabIndex wins.
                If mtxtFrom(i).Parent Is Me And mtxtFrom(i).Enabled Then
                    If txtFirst Is Nothing OrElse mtxtFrom(i).TabIndex < txtFirst.TabIndex Then
                        txtFirst = mtxtFrom(i)
                    End If
                End If
            Next
            If txtFirst IsNot Nothing Then
                txtFirst.Focus()
                ' Selecting all lets typing replace the starting value.
                txtFirst.SelectAll()
            End If
        End Sub

        ''' <summary>The focused item's guide text goes to the panel's message line.</summary>
        Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim i As Integer = CInt(CType(sender, Control).Tag)
            ' The item number comes from the Tag set in the constructor, so the From and To boxes
            ' show the same guide text.
            CntFP.mcntFPstrMsg = gudt項目Data(i).mstrMemo1.Trim(" "c, "　"c)
            CntFP.cntsubFP_Disp(5)
        End Sub

        ''' <summary>Applies the Fkey flags to the panel's buttons.</summary>
        Public Sub subFkey_Function()
            Dim i As Integer
            For i = 1 To 24
                ' Call this after changing Fkey. subFkey_Exec reads Fkey itself, so keys follow
                ' the flags even while the buttons still show the old state.
                CntFP.subFP_Enabled(i, Fkey(i))
            Next
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' The key codes F1-F12 are consecutive, so F1 maps to 1 and F12 to 12.
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                Dim intKey As Integer = e.KeyCode - Keys.F1 + 1
                ' Shift moves a key to the second row, e.g. Shift+F5 becomes 17.
                If e.Shift Then intKey = intKey + 12
                e.Handled = True
                ' Suppressing the key keeps it from reaching the focused box.
                e.SuppressKeyPress = True
                subFkey_Exec(intKey)
            ElseIf e.KeyCode = Keys.Enter And e.Modifiers = Keys.None Then
                ' Enter で次の入力へ
                e.Handled = True
                e.SuppressKeyPress = True
                ' Moves forward in tab order, to tab stops only, into containers, and wraps past
                ' the last box.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
            End If
            ' The base call still runs; handled keys are only marked.
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Runs key 1-24 (keyboard or panel button) when its Fkey is on.</summary>
        Private Sub subFkey_Exec(ByVal intKey As Integer)
            ' Keys switched off do nothing, whether pressed on the keyboard or clicked on the
            ' panel.
            If Not Fkey(intKey) Then Exit Sub
            Select Case intKey
                Case 3
                    sub中止()
                Case 13
                    sub担当者変更()
                Case 5, 6, 7, 8
                    ' The result is stored before the event is raised, so the host's handler can
                    ' test mblnERR_On. The event is raised even when an entry is wrong.
                    mblnERR_On = Not fnc入力チェック()
                    RaiseEvent Frmプリント範囲_Out(intKey)
                Case 1, 17
                    RaiseEvent Frmプリント範囲_Out(intKey)
            End Select
        End Sub

        ''' <summary>
        ''' Checks the shown entries: not empty, numbers (a real date for the date item), From not
        ''' after To. The first wrong box gets the focus; False then.
        ''' </summary>
        Private Function fnc入力チェック() As Boolean
            Dim i As Integer
            For i = 1 To C_項目数
                ' Only shown, enabled items are checked, so the fixed store box and hidden items
                ' never fail.
                If gudt項目Data(i).mintFlag <> 1 Or Not mtxtFrom(i).Enabled Then Continue For
                ' The To box has the form as Parent only when sub項目_Layout placed it.
                Dim blnTo As Boolean = (mtxtTo(i).Parent Is Me)
                If Not fnc値チェック(i, mtxtFrom(i)) Then Return False
                If blnTo Then
                    If Not fnc値チェック(i, mtxtTo(i)) Then Return False
                    Dim blnOK As Boolean
                    If i = C_日付 Then
                        ' Both boxes passed fnc値チェック before this comparison; equal values pass.
                        blnOK = CDate(mtxtFrom(i).Text) <= CDate(mtxtTo(i).Text)
                    Else
                        ' From 200 with To 100 fails here, and the focus goes to the To box.
                        blnOK = CLng(mtxtFrom(i).Text) <= CLng(mtxtTo(i).Text)
                    End If
                    If Not blnOK Then
                        subエラー位置(mtxtTo(i))
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>One box: a whole number, or for the date item a real date as yyyy/MM/dd.</summary>
        Private Function fnc値チェック(ByVal intI As Integer, ByVal txt As NnsTextBox.NnsTextBox) As Boolean
            ' Trimmed first because NumberStyles.None below allows no spaces.
            Dim strText As String = txt.Text.Trim
            If intI = C_日付 Then
                Dim dat As Date
                ' The pattern must match exactly, so a one-digit month or day, or any other
                ' separator, fails.
                If Date.TryParseExact(strText, "yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dat) Then
                    Return True
                End If
            Else
                Dim lng As Long
                ' NumberStyles.None accepts digits only: an empty box, "-1", "+1" and "1,000" all
                ' fail.
                If Long.TryParse(strText, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, lng) Then
                    Return True
                End If
            End If
            ' Every failure comes here, so the callers only need to return False.
            subエラー位置(txt)
            Return False
        End Function

        Private Sub subエラー位置(ByVal txt As NnsTextBox.NnsTextBox)
            txt.Focus()
            txt.SelectAll()
        End Sub

        ''' <summary>3 中止: every entry and option back to its starting value.</summary>
        Private Sub sub中止()
            Dim i As Integer
            For i = 1 To C_項目数
                ' Hidden items and the fixed store box are reset too, to the values sub項目_Layout
                ' chose.
                mtxtFrom(i).Text = mstrInitFrom(i)
                mtxtTo(i).Text = mstrInitTo(i)
            Next
            subGroup_Check()
            ' Clears the error flag, so no error from before 中止 remains.
            mblnERR_On = False
            subFocus_First()
        End Sub

        ''' <summary>
        ''' 13 担当者: asks for an operator code and checks it in the operator master. Found: it
        ''' becomes the operator (header slot 8). Unknown: message 87, nothing changes.
        ''' </summary>
        Private Sub sub担当者変更()
            Dim frmPass As New cls共通.mFrmPassWord
            frmPass.mstrTitle = "担当者"
            ' Cancel or close leaves the operator and the message unchanged.
            If frmPass.ShowDialog() <> DialogResult.OK Then Exit Sub

            Dim lngCd As Long
            Dim objTanto As New clsTANTO.mclsTANTO
            objTanto.mcnnMate = mcnnMate
            objTanto.mobjcommDB = gobjCommDB
            objTanto.mintKaisya = CType(gobjCommDB.Xml初期設定.Xml会社, Integer)
            ' A code that is not a number goes straight to message 87.
            If Long.TryParse(Trim(frmPass.mstrCode), lngCd) Then
                objTanto.mlngCd = lngCd
                If objTanto.fncTanto_Check() Then
                    glngIni担当者 = lngCd
                    ' Five-digit form, e.g. 42 becomes "00042"; slot 8 holds the operator value.
                    CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                    CntHP.mcntHP_Disp()
                    ' Clears any earlier error message.
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                    Exit Sub
                End If
            End If
            ' The message is copied only when FncGET_MSG returns True; otherwise the line is
            ' redrawn with what it already held.
            If gobjCommDB.FncGET_MSG(87, 87) = True Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End Sub

    End Class

End Namespace
