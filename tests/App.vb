Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program once per test run as its Sub Main does, on a UI thread of its own, and lets a test
''' act on it there and answer the dialogs that the action opens.
''' </summary>
Friend Module App
    Private mthrUi As Thread
    Public mfrmMain As mFrmH0806MTA

    ''' <summary>Starts the program (Load, Shown, the print-range screen) unless it runs already.</summary>
    Public Sub Start()
        If mthrUi IsNot Nothing Then Return
        ' The program's module (and the forms it holds) is first touched by Load, on the UI thread.
        Dim evtLoaded As New ManualResetEvent(False)
        mthrUi = New Thread(Sub()
                                mfrmMain = New mFrmH0806MTA
                                AddHandler mfrmMain.Load, Sub() evtLoaded.Set()
                                Application.Run(mfrmMain)
                            End Sub)
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf subStop
        mthrUi.SetApartmentState(ApartmentState.STA)
        mthrUi.IsBackground = True
        mthrUi.Start()
        If Not evtLoaded.WaitOne(60000) Then Throw New TimeoutException("the program did not load")
        Dim dtmLimit As Date = Now.AddSeconds(60)
        Do Until gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.IsHandleCreated AndAlso gFrmプリント範囲.txt仕入先From.Parent IsNot Nothing
            If Now > dtmLimit Then Throw New TimeoutException("the print-range screen did not open")
            Thread.Sleep(100)
        Loop
        ' The runner's own arguments reach the program as its command line: the store box takes them.
        Run(Sub() gFrmプリント範囲.txt店舗From.Text = "0")
    End Sub

    ''' <summary>Ends the program with F1 before the runner unloads the tests.</summary>
    Private Sub subStop(sender As Object, e As EventArgs)
        If gFrmプリント範囲 IsNot Nothing Then gFrmプリント範囲.BeginInvoke(Sub() mfrmMain.gFrmプリント範囲_Out(1))
        mthrUi.Join(10000)
    End Sub

    ''' <summary>Runs act on the UI thread and waits for it.</summary>
    Public Sub Run(act As Action)
        gFrmプリント範囲.Invoke(act)
    End Sub

    ''' <summary>
    ''' Runs act on the UI thread; each window it opens on top is handed to the next of answers, which
    ''' runs on the UI thread too and must close it. Returns the windows' titles in order.
    ''' </summary>
    Public Function Run(act As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim lstTitle As New List(Of String)
        Dim ar As IAsyncResult = gFrmプリント範囲.BeginInvoke(act)
        Dim intNext As Integer = 0
        Dim dtmLimit As Date = Now.AddSeconds(120)
        Do Until ar.IsCompleted
            If Now > dtmLimit Then Throw New TimeoutException("the action did not end")
            Dim frmTop As Form = fncTop()
            If frmTop IsNot Nothing Then
                If intNext > UBound(answers) Then Throw New InvalidOperationException("unexpected window: " & frmTop.Text)
                Dim answer As Action(Of Form) = answers(intNext)
                intNext += 1
                lstTitle.Add(frmTop.Text)
                Thread.Sleep(300)
                frmTop.Invoke(Sub() answer(frmTop))
                Do While fncTop() Is frmTop
                    If Now > dtmLimit Then Throw New TimeoutException("the answer did not close " & frmTop.Text)
                    Thread.Sleep(50)
                Loop
                ' A message box is never disposed; left to the finalizer it fails once the program has ended.
                gFrmプリント範囲.BeginInvoke(Sub() frmTop.Dispose())
            End If
            Thread.Sleep(50)
        Loop
        gFrmプリント範囲.EndInvoke(ar)
        Return lstTitle
    End Function

    ''' <summary>The window open on top of the print-range screen, if any.</summary>
    Private Function fncTop() As Form
        Dim frms = Application.OpenForms.Cast(Of Form).ToList
        Return frms.LastOrDefault(Function(f) f IsNot mfrmMain AndAlso f IsNot gFrmプリント範囲 AndAlso f.Visible)
    End Function

    ''' <summary>Answers a message box (or any window with an accept button) with OK.</summary>
    Public ReadOnly Ok As Action(Of Form) = Sub(f) If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()

    ''' <summary>Answers a file dialog with strPath.</summary>
    Public Function SaveAs(strPath As String) As Action(Of Form)
        Return Sub(f)
                   Dim cbo = fncAll(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   cbo.Text = strPath
                   f.AcceptButton.PerformClick()
               End Sub
    End Function

    Private Function fncAll(ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(fncAll(c)))
    End Function
End Module
