Imports System.Reflection
Imports System.Threading
Imports Word = Microsoft.Office.Interop.Word

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the forms on one UI thread with a message loop, as the programs do, and answers their
''' dialogs: each message box, input box or file dialog takes the next queued answer (a button's
''' text, an input or a file name) and its text is kept in Seen.
''' </summary>
Friend Module Ui
    Friend ReadOnly Answers As New Queue(Of String)
    Friend ReadOnly Seen As New List(Of String)
    Friend ReadOnly App As String = "TTSC 5.13"
    Private _host As Form

    Private Sub Start()
        If _host IsNot Nothing Then Exit Sub
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                _host = New Form
                                Dim h As IntPtr = _host.Handle
                                Dim timer As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                AddHandler timer.Tick, AddressOf AnswerDialogs
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        t.Start()
        ready.WaitOne()
    End Sub

    Friend Function Run(Of T)(ByVal f As Func(Of T)) As T
        Start()
        Return CType(_host.Invoke(f), T)
    End Function

    Friend Sub Run(ByVal a As Action)
        Start()
        _host.Invoke(a)
    End Sub

    ''' <summary>Starts an action that opens a modal window, without waiting for it.</summary>
    Friend Sub Post(ByVal a As Action)
        Start()
        _host.BeginInvoke(a)
    End Sub

    Friend Sub Wait(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Do Until Run(condition)
            If clock.Elapsed.TotalSeconds > seconds Then Throw New TimeoutException("condition not met")
            Thread.Sleep(50)
        Loop
    End Sub

    Private Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(Controls(k)))
    End Function

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim buttons As List(Of Button) = Controls(f).OfType(Of Button).ToList()
            Dim answer As String = If(Answers.Count > 0, Answers.Peek(), Nothing)
            If f.GetType().Name = "MessageBoxForm" Then
                Seen.Add(CStr(Field(f, "msgbox_text")))
                Console.WriteLine("    [message] " & Seen.Last())
                If answer IsNot Nothing AndAlso buttons.Any(Function(b) b.Text = answer) Then Answers.Dequeue() Else answer = buttons(0).Text
                buttons.First(Function(b) b.Text = answer).PerformClick()
            ElseIf f.GetType().Name = "DialogForm" Then
                Seen.Add(f.Text)
                Controls(f).OfType(Of ComboBox).Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = Answers.Dequeue()
                buttons.First(Function(b) b.Text = "Save").PerformClick()
            ElseIf f.GetType() Is GetType(Form) AndAlso f IsNot _host AndAlso buttons.Any(Function(b) b.Text = "OK") Then
                Seen.Add(Controls(f).OfType(Of Label).First().Text)
                If answer Is Nothing Then
                    buttons.First(Function(b) b.Text = "Cancel").PerformClick()
                Else
                    Controls(f).OfType(Of TextBox).First().Text = Answers.Dequeue()
                    buttons.First(Function(b) b.Text = "OK").PerformClick()
                End If
            End If
        Next
    End Sub

    ''' <summary>A private field of an object (a WithEvents one by its hidden name), looked up in its class and those below.</summary>
    Friend Function Field(ByVal o As Object, ByVal name As String) As Object
        Const all As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim t As Type = o.GetType()
        Do Until t.GetField(name, all) IsNot Nothing OrElse t.GetField("_" & name, all) IsNot Nothing
            t = t.BaseType
        Loop
        Return If(t.GetField(name, all), t.GetField("_" & name, all)).GetValue(o)
    End Function

    ''' <summary>Calls a private method, as the event that it handles would.</summary>
    Friend Sub Raise(ByVal o As Object, ByVal name As String, ParamArray ByVal args() As Object)
        o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    Friend Function Mouse(ByVal button As MouseButtons) As MouseEventArgs
        Return New MouseEventArgs(button, 1, 5, 5, 0)
    End Function

    ''' <summary>Opens a text file with this text in the Word stand-in; it becomes the active document.</summary>
    Friend Function Doc(ByVal text As String, Optional ByVal name As String = "doc.txt") As Word.Document
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllText(path, text)
        Return Run(Function() New Word.Global().Application.Documents.Open(path))
    End Function

    Friend ReadOnly Property Selection As Word.Selection
        Get
            Return Run(Function() New Word.Global().Selection)
        End Get
    End Property

    ''' <summary>What the programs opened through the desktop: tests/run puts a fake xdg-open first in PATH that logs it.</summary>
    Friend ReadOnly Property Opened As String
        Get
            Return IO.File.ReadAllText(Environment.GetEnvironmentVariable("OPENED_LOG"))
        End Get
    End Property
End Module
