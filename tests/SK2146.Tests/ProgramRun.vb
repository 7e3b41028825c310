Imports System.Reflection
Imports clsCommDB
Imports clsTENPO
Imports clsBUMON
Imports clsSYSTM
Imports clsTANTO
Imports clsMAKER
Imports clsSNAME
Imports frmMASTER_GET
Imports Frmプリント範囲
Imports Frmプリント範囲.mFrmプリント範囲
Imports Frmモニター明細
Imports SK2146

''' <summary>
''' Runs the program as it starts: a new host form shown with its Load and Shown, which shows the
''' print-range form as a dialog. A timer answers every dialog a job opens (message boxes, the save
''' dialog, the report preview, the code entry and the settings dialog) and, whenever the
''' print-range form is alone on screen, runs the next step; after the last step it presses F1.
''' </summary>
Friend Class ProgramRun

    Public ReadOnly Steps As New Queue(Of Action(Of mFrmプリント範囲))
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>File name typed into a save dialog; Nothing presses Cancel.</summary>
    Public SaveAs As String
    ''' <summary>Code typed into the code-entry dialog.</summary>
    Public Code As String
    ''' <summary>Printer typed into the settings dialog.</summary>
    Public Printer As String
    ''' <summary>Text of the last report preview.</summary>
    Public Preview As String

    Private mblnStep As Boolean
    Private mblnTimeout As Boolean
    Private mError As Exception
    Private ReadOnly mSeen As New List(Of Form)
    Private ReadOnly mWatch As Stopwatch = Stopwatch.StartNew()
    Private mblnEnd As Boolean

    Public Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public Shared ReadOnly SettingsFile As String = IO.Path.Combine(Folder, "INI", "NNS_MATE.xml")
    Public Shared ReadOnly DefinitionFile As String = IO.Path.Combine(Folder, "INI", "SK2146_商品アイテム別売上日報.xml")

    Public Sub Run(ByVal ParamArray acts() As Action(Of mFrmプリント範囲))
        For Each a In acts
            Steps.Enqueue(a)
        Next
        ' FormClosed of the last run set these to Nothing; the module made them at start.
        gobjCommDB = New mclsCommDB
        gobjTenpo = New mclsTENPO
        gobjBumon = New mclsBUMON
        gobjTanto = New mclsTANTO
        gobjMaker = New mclsMAKER
        gobjSystm = New mclsSYSTM
        gobjSname = New mclsSNAME
        gFrmMs_Get = New mfrmMASTER_GET
        gFrmプリント範囲 = New mFrmプリント範囲
        gFrmモニター明細 = New mFrmモニター明細
        gudtCommandData = New Command項目(5) {}
        gudtラジオボックス項目Data = New チェックボックス項目(3) {}
        gudtチェックボックス項目Data = New チェックボックス項目(2) {}
        gudt項目Data = New 項目(23) {}
        Dim tmr As New Timer With {.Interval = 150}
        AddHandler tmr.Tick, AddressOf Tick
        tmr.Start()
        Dim owners As Form() = {gFrmモニター明細, gFrmプリント範囲, New mFrmSK2146}
        Try
            Application.Run(owners(2))
        Finally
            tmr.Stop()
            ' Dialogs first, then their owners: a form left to the finalizer may outlive its owner's font.
            For Each f In mSeen.AsEnumerable().Reverse().Except(owners).Concat(owners).ToArray()
                f.Dispose()
            Next
        End Try
        If mError IsNot Nothing Then Throw New InvalidOperationException("answering a dialog failed", mError)
        If mblnTimeout Then Throw New TimeoutException("the program did not end; open: " & String.Join(",", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Name)))
    End Sub

    ''' <summary>Sends a function key to the print-range form as the keyboard does (Shift+F1 = 13).</summary>
    Public Shared Sub Press(ByVal frm As Form, ByVal intKey As Integer)
        Dim key As Keys = Keys.F1 + ((intKey - 1) Mod 12)
        If intKey > 12 Then key = key Or Keys.Shift
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(key)})
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Answer()
        Catch ex As Exception
            mError = ex
            Application.ExitThread()
        End Try
    End Sub

    Private Sub Answer()
        Dim frms = Application.OpenForms.Cast(Of Form)().ToArray()
        mSeen.AddRange(frms.Except(mSeen).Where(Function(f) f.GetType().Name <> "MessageBoxForm"))
        If mWatch.Elapsed.TotalSeconds > 60 Then
            mblnTimeout = True
            Application.ExitThread()
        End If
        For Each f In frms
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.Close()
                Case "DialogForm"
                    If SaveAs Is Nothing Then
                        Find(Of Button)(f, "Cancel").PerformClick()
                    Else
                        Find(Of ComboBox)(f, gobjCommDB.mstrCSV_Write_Name).Text = SaveAs
                        Find(Of Button)(f, "Save").PerformClick()
                    End If
                Case "mFrmRptPrint"
                    Dim doc = All(f).OfType(Of DataDynamics.ActiveReports.Viewer)().First().Document
                    If doc IsNot Nothing Then
                        Preview = String.Join(vbLf, doc.Pages.SelectMany(Function(p) p.Lines))
                        f.Close()
                    End If
                Case "mFrmPassWord"
                    If f.Visible Then
                        All(f).OfType(Of TextBox)().First().Text = Code
                        f.DialogResult = DialogResult.OK
                    End If
                Case "FrmSK2146_設定"
                    If f.Visible Then
                        All(f).OfType(Of ComboBox)().First().Text = Printer
                        All(f).OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                    End If
            End Select
        Next
        Dim frm = gFrmプリント範囲
        If frm Is Nothing OrElse Not frm.Visible OrElse mblnStep OrElse mblnEnd OrElse frms.Length > 2 Then Exit Sub
        mblnStep = True
        If Steps.Count = 0 Then mblnEnd = True
        frm.BeginInvoke(New MethodInvoker(
            Sub()
                If mblnEnd Then
                    Press(frm, 1)
                Else
                    Steps.Dequeue()(frm)
                End If
                mblnStep = False
            End Sub))
    End Sub

    Private Shared Function All(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(k) {k}.Concat(All(k)))
    End Function

    Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal strText As String) As T
        Return All(f).OfType(Of T)().First(Function(c) c.Text = strText)
    End Function

End Class
