' The add-in's host example: plays Word's part and no more. It opens the Word stand-in, loads the
' add-in as Word does (by ProgId, when its LoadBehavior is 3), opens the documents named on the
' command line, and when Enter is pressed (or at once without a console) saves and closes them and
' shuts the add-in down.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Word = Microsoft.Office.Interop.Word

Module WordHost
    Const ProgId As String = "TTSCStarter.Connect"

    Sub Main(ByVal args() As String)
        Dim app As Word.Application = New Word.Global().Application
        Dim addIn As Extensibility.IDTExtensibility2 = Nothing
        Dim custom As Array = New Object() {}
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\Word\Addins\" & ProgId)
        If key IsNot Nothing AndAlso CInt(key.GetValue("LoadBehavior", 0)) = 3 Then
            Dim dll As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TTSCStarter.dll")
            Dim type As Type = Reflection.Assembly.LoadFrom(dll).GetTypes().First(
                Function(t) t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).
                    Cast(Of Runtime.InteropServices.ProgIdAttribute)().Any(Function(a) a.Value = ProgId))
            addIn = CType(Activator.CreateInstance(type), Extensibility.IDTExtensibility2)
            addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, custom)
            addIn.OnStartupComplete(custom)
        End If

        Dim docs As New List(Of Word.Document)
        For Each path As String In args
            docs.Add(app.Documents.Open(path))
        Next
        Dim line As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() Console.ReadLine())
        Do Until line.IsCompleted
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        For Each doc As Word.Document In docs
            doc.Activate()
            doc.Save()
            doc.Close()
        Next

        If addIn IsNot Nothing Then
            addIn.OnBeginShutdown(custom)
            addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        End If
    End Sub
End Module
