Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs every test's forms on one UI thread, as the program has one, and drives them from the
''' test's thread: Run and Read marshal onto it, WaitFor polls a condition there.
''' </summary>
Friend Module Ui

    Private ReadOnly marshal As Control = StartUiThread()
    Private nextPort As Integer = 27100

    Private Function StartUiThread() As Control
        Dim ready As New Threading.ManualResetEvent(False)
        Dim host As Control = Nothing
        Dim thread As New Threading.Thread(
            Sub()
                host = New Control()
                host.CreateControl()
                ready.Set()
                Application.Run()
            End Sub)
        thread.IsBackground = True
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        ready.WaitOne()
        Return host
    End Function

    ''' <summary>
    ''' Runs this on the UI thread and waits for it, but fails instead of waiting for good once that
    ''' thread is gone, as an exception that Load lets out ends it.
    ''' </summary>
    Private Function OnUi(ByVal method As [Delegate]) As Object
        Dim result As IAsyncResult = marshal.BeginInvoke(method)
        Assert.True(result.AsyncWaitHandle.WaitOne(30000), "the UI thread does not answer")
        Return marshal.EndInvoke(result)
    End Function

    Sub Run(ByVal action As Action)
        OnUi(action)
    End Sub

    Sub Post(ByVal action As Action)
        marshal.BeginInvoke(action)
    End Sub

    Function Read(Of T)(ByVal getter As Func(Of T)) As T
        Return CType(OnUi(getter), T)
    End Function

    Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 10) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            If Read(condition) Then Return True
            Threading.Thread.Sleep(50)
        Loop While DateTime.Now < deadline
        Return False
    End Function

    Function NewPort() As Integer
        nextPort += 1
        Return nextPort
    End Function

    ''' <summary>
    ''' Clears the listener's saved settings and saves these name and value pairs. Unless given,
    ''' it starts as a Net Client with logging, popups and broadcast off, network address 127.0.0.1.
    ''' </summary>
    Sub Settings(ByVal ParamArray pairs() As String)
        Try
            DeleteSetting("WCListenerNET")
        Catch ex As ArgumentException
        End Try
        Dim given As New List(Of String)(pairs)
        given.AddRange({"comPort", "0", "logIsChecked", "0", "popsIsChecked", "0", "netBrodcast", "0", "nethost", "127.0.0.1"})
        For i As Integer = given.Count - 2 To 0 Step -2
            SaveSetting("WCListenerNET", "settings", given(i), given(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Shows a new Form1, whose Load runs then. It is posted, so that a message box from Load
    ''' fails the test instead of holding it.
    ''' </summary>
    Function StartListener() As Form1
        Dim form As Form1 = Read(Function() New Form1())
        Post(Sub() form.Show())
        Assert.True(WaitFor(Function() form.Visible), "the listener did not start")
        Return form
    End Function

    ''' <summary>
    ''' Shows a new Form1 whose Load shows a message box with this caption, and closes the box.
    ''' Mono's box goes on serving invokes for a while after it closes, so this waits until the
    ''' end of Load shows too.
    ''' </summary>
    Function StartPastBox(ByVal caption As String, ByVal loaded As Func(Of Form1, Boolean)) As Form1
        Dim form As Form1 = Read(Function() New Form1())
        Post(Sub() form.Show())
        Dim box As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form AndAlso f.Text = caption)
        Assert.True(WaitFor(Function() box() IsNot Nothing), "no box: " & caption)
        Run(Sub() box().Close())
        Assert.True(WaitFor(Function() form.Visible AndAlso form.Enabled AndAlso loaded(form)), "Load did not end")
        Return form
    End Function

    ''' <summary>Starts a Net Client listener on this port, with these settings besides.</summary>
    Function StartNetClient(ByVal port As Integer, ByVal ParamArray settingPairs() As String) As Form1
        Settings(settingPairs.Concat({"netBrodcastPort", CStr(port)}).ToArray())
        Return StartListener()
    End Function

    Sub Close(ByVal form As Form)
        Run(Sub() If Not form.IsDisposed Then form.Close())
    End Sub

    ''' <summary>A click as the user makes it: Click for a box or a tab, LinkClicked for a link.</summary>
    Sub Click(ByVal target As Control)
        Run(Sub() Press(target))
    End Sub

    ''' <summary>The same click on the UI thread, for one that opens a dialog and waits on it.</summary>
    Sub Press(ByVal target As Control)
        Dim link As LinkLabel = TryCast(target, LinkLabel)
        If link IsNot Nothing Then
            Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Else
            Raise(target, "OnClick", EventArgs.Empty)
        End If
    End Sub

    Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    Sub SendRecord(ByVal port As Integer, ByVal record As String)
        Using client As New UdpClient()
            Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(record)
            client.Send(bytes, bytes.Length, New IPEndPoint(IPAddress.Loopback, port))
        End Using
    End Sub

    ''' <summary>A comprehensive record laid out as parseCompRev reads it.</summary>
    Function Comprehensive(ByVal line As String, ByVal io As String, ByVal se As String, ByVal number As String, ByVal name As String) As String
        Return line & " " & io & " " & se & " 0012 G 03 12/14 10:30 AM " & number.PadRight(15) & name.PadRight(15)
    End Function

    ''' <summary>Whether each of the eleven option boxes is checked, toggleBox0 first.</summary>
    Function Toggles(ByVal form As Form1) As Boolean()
        Return Read(Function() Enumerable.Range(0, 11).Select(Function(i) CType(form.FindControl("toggleBox" & i, form), CheckBox).Checked).ToArray())
    End Function

    Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

End Module

''' <summary>
''' The caller ID unit's stand-in from stubs/, started on COM1 in the working folder, where the
''' listener opens it.
''' </summary>
Friend Class Unit
    Implements IDisposable

    Private ReadOnly process As Process

    Sub New()
        Dim start As New ProcessStartInfo("mono", """" & IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Unit).Assembly.Location), "CallerIdUnit.exe") & """ COM1")
        start.UseShellExecute = False
        start.RedirectStandardInput = True
        start.RedirectStandardOutput = True
        start.EnvironmentVariables.Remove("LD_PRELOAD")
        process = Process.Start(start)
        process.StandardOutput.ReadLine()
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        While Not IO.File.Exists("COM1") AndAlso DateTime.Now < deadline
            Threading.Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>Hands the unit a record, as a person types it.</summary>
    Sub Type(ByVal record As String)
        process.StandardInput.WriteLine(record)
        process.StandardInput.Flush()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        process.Kill()
        process.WaitForExit()
        Dim deadline As DateTime = DateTime.Now.AddSeconds(5)
        While IO.File.Exists("COM1") AndAlso DateTime.Now < deadline
            Threading.Thread.Sleep(50)
        End While
    End Sub

End Class
