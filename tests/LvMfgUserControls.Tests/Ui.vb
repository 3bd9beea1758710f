Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the controls on one UI thread, whose form holds the first calibrateUserControl of the
''' process: the one that serves the IPC channel and lists the database's profiles.
''' </summary>
Public Module Ui
    Public Const ConnString As String = "server=127.0.0.1;user id=mfguser;password=<password>;database=sensors;use procedure bodies=false"
    Public Host As calibrateUserControl
    Private ReadOnly HostForm As Form = StartHost()

    Private Function StartHost() As Form
        ' Works on locals only: the thread must not wait for this module's initialisation.
        Dim ready As New ManualResetEvent(False)
        Dim f As Form = Nothing
        Dim c As calibrateUserControl = Nothing
        Dim t As New Thread(Sub()
                                f = New Form
                                c = New calibrateUserControl With {.DbConnectionString = ConnString}
                                c.MaxCalibrationPoints = 11
                                f.Controls.Add(c)
                                AddHandler f.Shown, Sub() ready.Set()
                                Application.Run(f)
                            End Sub) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
        Host = c
        Return f
    End Function
    Public Sub OnUi(ByVal action As Action)
        Dim r As IAsyncResult = HostForm.BeginInvoke(action)
        Assert.True(r.AsyncWaitHandle.WaitOne(60000), "UI action timed out")
        HostForm.EndInvoke(r)
    End Sub
    ''' <summary>
    ''' A control shown in a form of its own (on the UI thread).
    ''' </summary>
    Public Function NewControl(Optional ByVal mode As calibrateUserControl.Enum_MODE = calibrateUserControl.Enum_MODE.calibrateDigital) As calibrateUserControl
        Dim c As New calibrateUserControl With {.mode = mode}
        c.MaxCalibrationPoints = 11
        Dim f As New Form
        f.Controls.Add(c)
        f.Show()
        Return c
    End Function
    ''' <summary>
    ''' Clicks a button in each of the next dialogs, in order; "OK=12" first types 12 in its text box.
    ''' </summary>
    Public Sub Answer(ByVal ParamArray replies As String())
        Dim queue As New Queue(Of String)(replies)
        Dim last As Form = Nothing
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim dlg As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                               If dlg Is Nothing OrElse dlg Is last Then Return
                               last = dlg
                               Dim reply() As String = queue.Dequeue.Split("="c)
                               If reply.Length > 1 Then All(dlg).OfType(Of TextBox).First.Text = reply(1)
                               All(dlg).OfType(Of Button).First(Function(b) b.Text = reply(0)).PerformClick()
                               If queue.Count = 0 Then t.Dispose()
                           End Sub
        t.Start()
    End Sub
    Private Function All(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(All(x)))
    End Function
    Public Function Find(Of T As Control)(ByVal c As Control, ByVal name As String) As T
        Return CType(c.Controls.Find(name, True)(0), T)
    End Function
    ''' <summary>
    ''' A private field, e.g. "_lblCCOffset" or "_mnuClearLoads" (the field behind a WithEvents member).
    ''' </summary>
    Public Function Field(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function
    ''' <summary>
    ''' Raises a control's event as a user would, e.g. Raise(chk, "OnClick", EventArgs.Empty).
    ''' </summary>
    Public Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType}, Nothing).Invoke(c, {e})
    End Sub
End Module
