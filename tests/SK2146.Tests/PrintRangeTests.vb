Imports System.Reflection
Imports Frmプリント範囲
Imports Frmプリント範囲.mFrmプリント範囲

''' <summary>
''' The print-range form's entry rules without a database: laid out from a small definition (the
''' private layout steps of its Load, masters left out), keys sent as the keyboard sends them.
''' </summary>
Public Class PrintRangeTests
    Implements IDisposable

    ''' <summary>
    ''' Each Frmプリント範囲_Out event is recorded with the form's error flag at that moment, so a test
    ''' sees which key was passed on and whether the entries failed.
    ''' </summary>
    Private ReadOnly mOut As New List(Of Integer)
    Private ReadOnly mErr As New List(Of Boolean)
    Private mForm As mFrmプリント範囲

    ''' <summary>
    ''' Builds the form without a database, with store, date and department entries, check group 1
    ''' switched off, and keys F1, F3, F5 and Shift+F1 enabled. Only the private layout steps of
    ''' Load run.
    ''' </summary>
    Private Function NewForm(Optional ByVal str処理店舗 As String = "99999") As mFrmプリント範囲
        Dim f As New mFrmプリント範囲
        mForm = f
        f.gobjCommDB = New clsCommDB.mclsCommDB
        f.gobjCommDB.Xml初期設定.Xml会社 = "1"
        f.gobjCommDB.Xml初期設定.Xml処理店舗 = str処理店舗
        Dim udt(23) As 項目
        ' The arguments are index, Y position, default From, default To, byte limit, and whether a
        ' To box is made; store and department get a To box, the date does not.
        udt(1) = Item(1, 125, 1, 99999, 5, 1)    ' 店舗
        udt(3) = Item(2, 175, 0, 88888888, 10, 0) ' 日付
        udt(6) = Item(3, 225, 0, 9999, 4, 1)     ' 部門
        f.gudt項目Data = udt
        Dim chk(2) As チェックボックス項目
        chk(1).mblnchkNm1_Chk = True              ' group switched off, options still set
        f.gudtチェックボックス項目Data = chk
        f.gudtラジオボックス項目Data = New チェックボックス項目(3) {}
        For Each k In {1, 3, 5, 13}
            f.Fkey(k) = True
        Next
        AddHandler f.Frmプリント範囲_Out, Sub(e)
                                           mOut.Add(e)
                                           mErr.Add(f.mblnERR_On)
                                       End Sub
        For Each s In {"sub項目_Layout", "subGroup_Layout"}
            GetType(mFrmプリント範囲).GetMethod(s, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
        Next
        Return f
    End Function

    Private Shared Function Item(ByVal intIndex As Integer, ByVal intY As Integer, ByVal lngFrom As Long, ByVal lngTo As Long,
                                 ByVal intByte As Integer, ByVal intTo As Integer) As 項目
        Return New 項目 With {.mstrName = "項目:", .mintFlag = 1, .mintPosX = 220, .mintPosY = intY, .mintIndex = intIndex,
            .mintTabStop = 1, .mintToTxtFlag = intTo, .mlngInitFrom = lngFrom, .mlngInitTo = lngTo, .mintNnsMaxByte = intByte,
            .mstrMemo1 = "案内"}
    End Function

    ''' <summary>
    ''' Each case has one bad entry: an empty date, an impossible day, a non-numeric From, or From
    ''' greater than To.
    ''' </summary>
    <Theory>
    <InlineData("", "0", "9999")>
    <InlineData("2024/02/30", "0", "9999")>
    <InlineData("2024/02/29", "x", "9999")>
    <InlineData("2024/02/29", "50", "10")>
    Public Sub WrongEntriesSetTheErrorFlag(ByVal strDate As String, ByVal strFrom As String, ByVal strTo As String)
        Dim f = NewForm()
        f.txt日付From.Text = strDate
        f.txt部門From.Text = strFrom
        f.txt部門To.Text = strTo
        ProgramRun.Press(f, 5)
        ' F5 is still passed on exactly once, but with the error flag set, so the caller can tell
        ' a failed check from a valid range.
        Assert.Equal(New Integer() {5}, mOut.ToArray())
        Assert.Equal(New Boolean() {True}, mErr.ToArray())
    End Sub

    <Fact>
    Public Sub KeysSwitchedOffDoNothing()
        ' F6 and F8 are not among the enabled keys, so pressing them must raise no Out event.
        Dim f = NewForm()
        ProgramRun.Press(f, 6)
        ProgramRun.Press(f, 8)
        Assert.Empty(mOut)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Null-conditional because a test that fails before NewForm leaves mForm Nothing.
        mForm?.Dispose()
    End Sub

End Class
