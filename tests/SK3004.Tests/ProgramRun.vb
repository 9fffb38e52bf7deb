Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program as its Sub Main does (Application.Run(New mFrmSK3004)) on a UI thread of its
''' own, after making the module objects anew as a new process has them and putting the shipped
''' settings file in place, pointed at the test database. Once the print-range form is shown, the
''' test's script runs on the UI thread. Forms that open on the way are handed to the test by a
''' timer: message boxes are read and closed, file dialogs answered with SaveAs (Nothing cancels),
''' other forms go to OnForm.
''' </summary>
Public Class ProgramRun
    Public Shared ReadOnly Property AppPath As String = Application.StartupPath
    Public Shared ReadOnly Property DefinitionFile As String = IO.Path.Combine(AppPath, "INI", "SK3004_ﾌﾞﾗﾝﾄﾞ別売買実績表.xml")

    Public Messages As New List(Of String)
    Public SaveAs As String
    Public OnForm As Func(Of Form, Boolean)
    Public OnLoad As Action(Of mFrmSK3004)
    Private mErr As Exception

    ''' <summary>The settings file as the program reads it, with the test database's connection.</summary>
    Public Shared Function Settings() As clsCommDB.clsCommDB
        Dim obj As New clsCommDB.clsCommDB With {.mstrPATH = AppPath}
        obj.pfc共通開始()
        Return obj
    End Function

    Public Shared Sub FreshStart()
        IO.File.Copy(IO.Path.Combine(TestDb.RepoPath(), "src", "INI", "初期設定.xml"), IO.Path.Combine(AppPath, "INI", "初期設定.xml"), True)
        Dim obj = Settings()
        obj.Xml初期設定.Xmlオラクル = TestDb.ConnectionString
        obj.psb共通終了()
        gobjCommDB = New clsCommDB.clsCommDB
        gobjTenpo = New clsCommDB.clsTENPO : gobjMaker = New clsCommDB.clsMAKER
        gobjSystm = New clsCommDB.clsSYSTM : gobjSname = New clsCommDB.clsSNAME
        gobjDbnri = New clsCommDB.clsMaster : gobjBunri = New clsCommDB.clsMaster
        gobjBumon = New clsCommDB.clsMaster : gobjTanto = New clsCommDB.clsMaster
        gobjSiire = New clsCommDB.clsMaster : gobjSyohn = New clsCommDB.clsMaster
        gobjKmf = New clsCommDB.clsMaster : gobjClass = New clsCommDB.clsMaster
        gobjRegmf = New clsCommDB.clsMaster : gFrmMs_Get = New clsCommDB.FrmMs_Get
        Frm集計明細.mFrm集計明細.gFrm集計明細 = New Frm集計明細.Frm集計明細
        gFrmプリント範囲 = New Frmプリント範囲.Frmプリント範囲
        ReDim gudtCommandData(20)
        gdtbMain = New DataTable : gdtbSname = New DataTable
    End Sub

    Public Sub Run(ByVal script As Action)
        Dim t As New Thread(Sub() subUiThread(script))
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        If Not t.Join(120000) Then Throw New TimeoutException("the program did not end")
        If mErr IsNot Nothing Then Throw New Exception("the program failed", mErr)
    End Sub

    Private Sub subUiThread(ByVal script As Action)
        Try
            FreshStart()
            Dim frm As New mFrmSK3004
            Dim colForms As Form() = {gFrmプリント範囲, Frm集計明細.mFrm集計明細.gFrm集計明細, gFrmMs_Get, frm}
            AddHandler Application.ThreadException, Sub(s, e)
                                                        mErr = e.Exception
                                                        Application.ExitThread()
                                                    End Sub
            If OnLoad IsNot Nothing Then AddHandler frm.Load, Sub() OnLoad(frm)
            AddHandler gFrmプリント範囲.Shown, Sub() gFrmプリント範囲.BeginInvoke(script)
            Dim tmr As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler tmr.Tick, AddressOf subTick
            tmr.Start()
            Application.Run(frm)
            tmr.Stop()
            'The run's forms go now, owned ones first: Mono's finalizer would lay a dead owner out again.
            For Each f As Form In colForms
                For Each o As Form In f.OwnedForms
                    o.Dispose()
                Next
                f.Dispose()
            Next
        Catch ex As Exception
            mErr = ex
        End Try
    End Sub

    Private Sub subTick(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not frm.Visible Then Continue For
            Select Case frm.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(Field(frm, "msgbox_text")))
                    frm.Close()
                Case "DialogForm"
                    Dim dlg As Object = Field(frm, "owner")
                    If SaveAs Is Nothing Then
                        CType(Field(dlg, "cancelButton"), Button).PerformClick()
                    Else
                        CType(Field(dlg, "fileNameComboBox"), ComboBox).Text = SaveAs
                        CType(Field(dlg, "openSaveButton"), Button).PerformClick()
                    End If
                Case Else
                    If OnForm IsNot Nothing AndAlso OnForm(frm) Then frm.Close()
            End Select
        Next
    End Sub

    Private Shared Function Field(ByVal obj As Object, ByVal name As String) As Object
        Dim t As Type = obj.GetType()
        Do Until t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

End Class
