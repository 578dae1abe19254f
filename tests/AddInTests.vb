Imports Microsoft.Win32

''' <summary>The add-in's jobs through Connect, loaded by the host example as Word loads it.</summary>
Public Class AddInTests
    ''' <summary>
    ''' The add-in's registration under the current user; the constructor sets LoadBehavior to 3
    ''' here, and the shutdown test reads it back as 0 once Bookmarks is off.
    ''' </summary>
    Private Const AddInKey As String = "Software\Microsoft\Office\Word\Addins\TTSCStarter.Connect"
    ''' <summary>
    ''' The add-in's bookmark store lies in the user's Personal folder and is named after the user;
    ''' deleting it in the constructor starts each test with no stored positions.
    ''' </summary>
    Private ReadOnly BookmarksFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), SystemInformation.UserName & " bookmarks.xml")
    ''' <summary>
    ''' A new folder per test instance, named by a GUID in its 32-digit form, so documents from
    ''' different tests never share a path.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Try
            ' DeleteSetting throws when the program has no stored settings yet, so the error is
            ' swallowed and every test starts from defaults.
            DeleteSetting(App)
        Catch
        End Try
        SaveSetting(App, "Settings", "AssemblyPath", Application.StartupPath)
        SaveSetting(App, "Settings", "AssemblyExePath", IO.Path.Combine(Application.StartupPath, "TTSC 5.13.exe"))
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(AddInKey)
            key.SetValue("LoadBehavior", 3)
        End Using
        IO.File.Delete(BookmarksFile)
        IO.Directory.CreateDirectory(Folder)
    End Sub

    Private Function File(ByVal name As String) As String
        Dim path As String = IO.Path.Combine(Folder, name)
        ' The first paragraph is 28 characters and its end counts as one more in Word's positions,
        ' so the second paragraph starts at 29 and runs to 63.
        IO.File.WriteAllText(path, "One two three four five six." & vbLf & "Seven eight nine ten eleven twelve.")
        Return path
    End Function

    ''' <summary>
    ''' Runs the host: Word starts with wordDocument open (if any), then opens the documents; they are
    ''' saved and closed and the add-in shut down once whileOpen is done.
    ''' </summary>
    Private Sub Host(ByVal whileOpen As Action, ByVal wordDocument As String, ParamArray ByVal documents() As String)
        ' Each document is quoted so a path with spaces stays one argument; standard input is
        ' redirected so the Finally can close it.
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(Application.StartupPath, "WordHost.exe") & """ " &
                                         String.Join(" ", documents.Select(Function(d) """" & d & """"))) With {.UseShellExecute = False, .RedirectStandardInput = True}
        ' With Nothing, Word starts with no document, since its application opens one only for a
        ' non-empty WORD_DOCUMENT.
        info.EnvironmentVariables("WORD_DOCUMENT") = wordDocument
        Using host As Diagnostics.Process = Diagnostics.Process.Start(info)
            Try
                whileOpen()
            Finally
                ' This runs even when whileOpen threw; a host still running after 60 seconds is
                ' killed so a test never hangs.
                host.StandardInput.Close()
                If Not host.WaitForExit(60000) Then host.Kill()
            End Try
        End Using
    End Sub

    Private Function Bookmarks() As DataTable
        Dim ds As New DataSet
        ' The schema gives the table its columns even when no bookmark file exists; the table is
        ' then returned empty.
        ds.ReadXmlSchema(IO.Path.Combine(Application.StartupPath, "Bookmarks.xsd"))
        If IO.File.Exists(BookmarksFile) Then ds.ReadXml(BookmarksFile)
        Return ds.Tables("BookmarkedDocuments")
    End Function

    Private Function Documents() As IEnumerable(Of String)
        Return Bookmarks().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Document")))
    End Function

    Private Sub Seed(ParamArray ByVal rows()() As Object)
        Dim table As DataTable = Bookmarks()
        For Each row As Object() In rows
            ' Rows.Add takes the values in column order: document, cursor position, last open
            ' time.
            table.Rows.Add(row)
        Next
        table.DataSet.WriteXml(BookmarksFile)
    End Sub

    ''' <summary>
    ''' The panel's processes, found by their command line: under Mono every other Mono process is
    ''' named after the runtime (mono-sgen), so the add-in's search by name finds none.
    ''' </summary>
    Private Shared Function Panels() As List(Of Integer)
        Dim found As New List(Of Integer)
        For Each dir As String In IO.Directory.GetDirectories("/proc")
            Try
                ' Entries that are not process numbers, such as self, make CInt throw, and a
                ' process that ends mid-scan makes the read throw; the empty Catch skips both.
                If IO.File.ReadAllText(dir & "/cmdline").Contains(App & ".exe") Then found.Add(CInt(IO.Path.GetFileName(dir)))
            Catch
            End Try
        Next
        Return found
    End Function

    <Fact>
    Public Sub StartupComplete_StartsTheProgramAndCreatesTheBookmarks()
        SaveSetting(App, "Settings", "AutoLoadUnload", "True")
        ' Panels that ran before the test are left alone: only new ones are waited for and killed.
        Dim before As List(Of Integer) = Panels()
        Host(Sub() Wait(Function() Panels().Except(before).Any() AndAlso IO.File.Exists(BookmarksFile), 60), File("doc.txt"))
        For Each pid As Integer In Panels().Except(before)
            Diagnostics.Process.GetProcessById(pid).Kill()
        Next
    End Sub

    <Fact>
    Public Sub DocumentOpen_RestoresTheStoredCursorPosition()
        Dim document As String = File("doc.txt")
        Seed({document, 35, Now.AddDays(-5)})
        Host(Sub() Threading.Thread.Sleep(1000), Nothing, document)
        ' The cursor goes to the start of the stored position's line (the second, from 29).
        Dim row As DataRow = Bookmarks().Rows(0)
        ' Position 35 lies in the second paragraph (29 to 63), so opening moved the cursor to 29
        ' and closing stored that; LastOpen was renewed.
        Assert.Equal(29, CInt(row("CursorPosition")))
        Assert.Equal(Today, CDate(row("LastOpen")).Date)
    End Sub

    <Fact>
    Public Sub SaveAndClose_StoreThePositionButSkipTemplates()
        Host(Sub() Threading.Thread.Sleep(1000), Nothing, File("doc.txt"), File("form.dot"))
        ' form.dot is a template by its extension, so only doc.txt gets a row.
        Assert.Equal({IO.Path.Combine(Folder, "doc.txt")}, Documents())
    End Sub

    <Fact>
    Public Sub Shutdown_DropsOldBookmarksAndSwitchesAutoloadOff()
        SaveSetting(App, "Settings", "BookmarksDeltaTime", "30")
        ' With a limit of 30 days, shutdown drops the 40-day-old row and keeps the 10-day-old one.
        Seed({"/old.txt", 1, Now.AddDays(-40)}, {"/recent.txt", 2, Now.AddDays(-10)})
        Host(Sub() Threading.Thread.Sleep(500), Nothing)
        Assert.Equal({"/recent.txt"}, Documents())

        SaveSetting(App, "Settings", "Bookmarks", "False")
        Host(Sub() Threading.Thread.Sleep(500), Nothing)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(AddInKey)
            Assert.Equal(0, CInt(key.GetValue("LoadBehavior")))
        End Using
    End Sub
End Class
