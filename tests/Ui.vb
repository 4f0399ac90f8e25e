Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' Starts the program's main window as My.MyApplication does, answers its modal dialogs and lets
''' the message loop run, so that the tests use the windows as a user does.
''' </summary>
Public Module Ui
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>
    ''' A member of obj (or of the type, for a shared one) that the tests can't reach otherwise.
    ''' </summary>
    Public Function Peek(obj As Object, name As String, Optional type As Type = Nothing) As Object
        type = If(type, obj.GetType())
        Dim f As FieldInfo = type.GetField(name, Flags)
        If f IsNot Nothing Then Return f.GetValue(obj)
        Return type.GetProperty(name, Flags).GetValue(obj)
    End Function

    Public Sub Poke(obj As Object, name As String, value As Object, Optional type As Type = Nothing)
        type = If(type, obj.GetType())
        Dim f As FieldInfo = type.GetField(name, Flags)
        If f IsNot Nothing Then f.SetValue(obj, value) Else type.GetProperty(name, Flags).SetValue(obj, value)
    End Sub

    Public Function CallOn(obj As Object, name As String, ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(name, Flags).Invoke(obj, args)
    End Function

    ''' <summary>
    ''' Lets the message loop run for ms milliseconds, or until done turns True; returns done's last
    ''' answer.
    ''' </summary>
    Public Function Pump(ms As Integer, Optional done As Func(Of Boolean) = Nothing) As Boolean
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            If done IsNot Nothing AndAlso done() Then Return True
            Threading.Thread.Sleep(5)
        Loop While Date.Now < until
        Return done Is Nothing
    End Function

    Private ReadOnly answering As New List(Of Timer)

    ''' <summary>
    ''' Answers each window that matches, from inside its modal loop, until CloseAll, and keeps each
    ''' answered window's text (for a message box, its message) in the list it returns.
    ''' </summary>
    Public Function Answer(match As Func(Of Form, Boolean), act As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim tmr As New Timer With {.Interval = 20}
        AddHandler tmr.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(match).ToList()
                    Dim msg As FieldInfo = f.GetType().GetField("msgbox_text", Flags)
                    seen.Add(If(msg Is Nothing, f.Text, CStr(msg.GetValue(f))))
                    act(f)
                Next
            End Sub
        tmr.Start()
        answering.Add(tmr)
        Return seen
    End Function

    ''' <summary>
    ''' Closes every message box that shows, and keeps its message.
    ''' </summary>
    Public Function MessageBoxes() As List(Of String)
        Return Answer(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f) f.Close())
    End Function

    ''' <summary>
    ''' Starts frmMain with the command line args, as the program starts it, and accepts the
    ''' licence where it asks; licence says whether it asked.
    ''' </summary>
    Public Function Start(ByRef licence As Boolean, ParamArray args() As String) As frmMain
        Poke(Midevik.My.MyProject.Application, "InternalCommandLine", Array.AsReadOnly(args))
        Dim asked As List(Of String) = Answer(Function(f) TypeOf f Is frmSla, Sub(f) CType(f, frmSla).btnAccept.PerformClick())
        Dim main As New frmMain
        main.Show()
        Pump(50)
        licence = asked.Count > 0
        Return main
    End Function

    Public Function Start(ParamArray args() As String) As frmMain
        Return Start(False, args)
    End Function

    ''' <summary>
    ''' Waits for the first poll to connect the interface and, where there is one, the chip.
    ''' </summary>
    Public Function Connected(main As frmMain) As frmMain
        Pump(3000, Function() mvc.Connection.InterfaceConnected)
        Pump(200)
        Return main
    End Function

    ''' <summary>
    ''' The parameter's control in the main window.
    ''' </summary>
    Public Function ControlOf(name As String) As Control
        Return mvc.Model.Views(mvc.Model.Parameter(name).Index).First(Function(v) v.HasControl).Ctrl
    End Function

    ''' <summary>
    ''' Closes the main window and every other one. Only one main window lives in the program, so
    ''' the closed one's timer and model events are stopped here, as the program's end stops them.
    ''' </summary>
    Public Sub CloseAll(main As frmMain)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f IsNot main Then f.Close()
        Next
        If main IsNot Nothing Then
            main.Close()
            Dim tmr As Timer = CType(Peek(main, "m_tmr"), Timer)
            If tmr IsNot Nothing Then tmr.Stop()
            Poke(main, "m_theModel", Nothing)
            Poke(main, "m_conn", Nothing)
        End If
        Pump(50)
        answering.ForEach(Sub(t) t.Dispose())
        answering.Clear()
        Poke(Nothing, "m_deviceConnected", False, GetType(mvc.Connection))
        Poke(Nothing, "m_interfaceConnected", False, GetType(mvc.Connection))
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", Nothing)
    End Sub

    ''' <summary>
    ''' Types keys (xdotool's names, such as "ctrl+F3") on the X display with the pointer over the
    ''' window, or holds them down while act runs, as the user's keyboard does.
    ''' </summary>
    Public Sub Keys(form As Form, names As String, Optional act As Action = Nothing)
        Dim centre As Point = form.PointToScreen(New Point(form.ClientSize.Width \ 2, form.ClientSize.Height \ 2))
        Xdotool("mousemove " & centre.X & " " & centre.Y)
        If act Is Nothing Then
            Xdotool("key " & names)
            Pump(200)
        Else
            Xdotool("keydown " & names)
            Pump(200)
            act()
            Xdotool("keyup " & names)
            Pump(200)
        End If
    End Sub

    Private Sub Xdotool(args As String)
        Process.Start("xdotool", args).WaitForExit()
    End Sub

    <DllImport("libc", SetLastError:=True)>
    Private Function dup(fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)>
    Private Function dup2(fd As Integer, fd2 As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True, CharSet:=CharSet.Ansi)>
    Private Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc")>
    Private Function close(fd As Integer) As Integer
    End Function

    ''' <summary>
    ''' What the native library writes to standard error while act runs.
    ''' </summary>
    Public Function NativeStderr(act As Action) As String
        Dim path As String = IO.Path.GetTempFileName()
        Dim saved As Integer = dup(2)
        Dim fd As Integer = open(path, 1)
        dup2(fd, 2)
        close(fd)
        Try
            act()
        Finally
            dup2(saved, 2)
            close(saved)
        End Try
        Return IO.File.ReadAllText(path)
    End Function
End Module
