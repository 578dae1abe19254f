Imports Microsoft.Win32
Imports TTSC_5

''' <summary>The panel's jobs through frmPanel, started as My.Application starts it, with the stand-ins.</summary>
Public Class PanelTests
    Implements IDisposable

    ''' <summary>
    ''' Set by Start; stays Nothing in a test that runs the program as its own process, which
    ''' Dispose then skips.
    ''' </summary>
    Private panel As frmPanel
    Private Const AddInKey As String = "Software\Microsoft\Office\Word\Addins\TTSCStarter.Connect"

    Public Sub New()
        Try
            DeleteSetting(App)
        Catch
        End Try
        ' False lets the deletion pass when the key is absent, so the add-in switches start
        ' unregistered.
        Registry.CurrentUser.DeleteSubKeyTree(AddInKey, False)
        ' Answers and Seen are shared by all tests, so each test starts with both empty.
        Answers.Clear()
        Seen.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If panel Is Nothing Then Exit Sub
        ' The end of a stopped stream still reaches the panel: it must find it there.
        Run(Sub() Raise(panel, "btnStop_Click", panel.btnStop, EventArgs.Empty))
        ' The wait and the sleep give the stopped stream's end time to reach the panel before the
        ' form is disposed.
        Wait(Function() Not Speaking(), 10)
        Threading.Thread.Sleep(500)
        Run(Sub() panel.Dispose())
    End Sub

    Private Function Start() As frmPanel
        panel = Run(Function()
                        Dim f As New frmPanel
                        f.Show()
                        Return f
                    End Function)
        ' The start ends when the splash is gone: until then its DoEvents may run the test's calls.
        Wait(Function() panel.lblSplash.IsDisposed)
        Return panel
    End Function

    Private Function Speaking() As Boolean
        ' blnSpeaking is private, so it is read through Field.
        Return CBool(Field(panel, "blnSpeaking"))
    End Function

    ''' <summary>Waits for the speech to end, keeping each word that the selection showed meanwhile.</summary>
    Private Function WordsUntilSilent() As List(Of String)
        Dim words As New List(Of String)
        Wait(Function()
                 Dim text As String = Selection.Text
                 ' Empty selections and repeats of the last word are skipped, so a word shown
                 ' across many checks counts once; the list ends when blnSpeaking turns False.
                 If text <> "" AndAlso (words.Count = 0 OrElse words.Last() <> text) Then words.Add(text)
                 Return Not Speaking()
             End Function, 60)
        Return words
    End Function

    <Fact>
    Public Sub Start_FillsTheListsAndRestoresEverySetting()
        Doc("Text.")
        ' Settings are stored as strings; each one below is checked against the control or value
        ' it restores.
        For Each s As String() In {({"KeepTrack", "False"}), ({"Voice", "1"}), ({"AudioOutputStream", "5"}), ({"Rate", "3"}),
                                   ({"Skip", "2"}), ({"Bookmarks", "False"}), ({"BookmarksDeltaTime", "45"}), ({"UseSAPI4", "True"}),
                                   ({"SAPI4Voice", "1"}), ({"UseSAPI5", "True"}), ({"Opacity", "0.8"}), ({"Left", "10"}), ({"Top", "20"})}
            SaveSetting(App, "Settings", s(0), s(1))
        Next
        Start()
        Run(Sub()
                Assert.Equal(2, panel.cbSAPI5.Items.Count)
                ' Voice 1 selects the second of two voices; AudioOutputStream 5 selects the sixth
                ' of 36 formats.
                Assert.Equal(1, panel.cbSAPI5.SelectedIndex)
                Assert.Equal(36, panel.cbFormat.Items.Count)
                Assert.Equal(5, panel.cbFormat.SelectedIndex)
                Assert.Equal(0, panel.cbOutput.SelectedIndex)
                Assert.Equal(2, panel.cbSAPI4.Items.Count)
                Assert.Equal(1, panel.cbSAPI4.SelectedIndex)
                Assert.False(panel.chkKeepTrack.Checked)
                ' Skip 2 and Rate 3 reach the sentence counter and the rate bar unchanged.
                Assert.Equal(2D, panel.nudSkipSent.Value)
                Assert.Equal(3, panel.trbRate.Value)
                Assert.False(panel.chkBookmarks.Checked)
                ' The bookmarks box shows the stored day limit in its text, here 45.
                Assert.Contains("∆T=45", panel.chkBookmarks.Text)
                Assert.Equal(0.8, panel.Opacity, 2)
                Assert.Equal(10, panel.Left)
                ' The tray icon's menu is built during start with nine items.
                Assert.Equal(9, CType(Field(panel, "Notify"), NotifyIcon).ContextMenu.MenuItems.Count)
            End Sub)
        ' Start writes the program's folder as AssemblyPath, the same setting AddInTests writes
        ' before hosting the add-in.
        Assert.Equal(Application.StartupPath, GetSetting(App, "Settings", "AssemblyPath"))
    End Sub

    <Fact>
    Public Sub SayAll_ReadsFromTheTopAndMarksEachWord()
        Doc("One two three. Four five.")
        Start()
        ' The cursor sits at Four, yet without ReadFromCursor the reading starts from One.
        Run(Sub() Selection.Start = 15)
        Run(Sub() panel.btnSayAll.PerformClick())
        Wait(AddressOf Speaking)
        Dim words As List(Of String) = WordsUntilSilent()
        Assert.Equal({"One", "two", "three", "Four", "five"}, words)
        Run(Sub() Assert.True(panel.btnSayAll.Enabled))

        ' A document of more than 100000 characters: when the first chunk's stream ends, the next
        ' chunk starts where the first one ended.
        Doc(String.Join(" ", Enumerable.Repeat("Word.", 20000)))
        ' 20000 words of five characters joined by single spaces make 119999 characters, so the
        ' first chunk is 100000.
        Run(Sub() panel.btnSayAll.PerformClick())
        Wait(AddressOf Speaking)
        ' Purging with no text ends the first chunk's stream at once instead of after all its
        ' words.
        Run(Sub() CType(Field(panel, "Voice"), SpeechLib.SpVoice).Speak(Nothing, SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak))
        Wait(Function() Not CBool(Field(panel, "blnGoOn")), 10)
        Assert.Equal(100000, CInt(Field(panel, "intSelectionStart")))
        ' The rest is 119999 minus 100000, 19999 characters, taken from position 100000.
        Assert.Equal(19999, CStr(Field(panel, "strMainText")).Length)
    End Sub

    <Fact>
    Public Sub SayAll_WithSapi4MarksAWordFromEachPosition()
        SaveSetting(App, "Settings", "UseSAPI4", "True")
        SaveSetting(App, "Settings", "UseSAPI5", "False")
        Doc("One two three.")
        Start()
        Run(Sub() panel.btnSayAll.PerformClick())
        Wait(AddressOf Speaking)
        ' With SAPI 4 each mark selects one word and the spaces after it; three is followed by a
        ' period, not a space, so it has none.
        Assert.Equal({"One ", "two ", "three"}, WordsUntilSilent())
    End Sub

    <Fact>
    Public Sub SayAll_FromTheCursorAndInChunks()
        ' With ReadFromCursor, reading begins at the cursor: position 15 is the start of Four.
        SaveSetting(App, "Settings", "ReadFromCursor", "True")
        Doc("One two three. Four five.")
        Start()
        Run(Sub() Selection.Start = 15)
        Run(Sub() panel.btnSayAll.PerformClick())
        Wait(AddressOf Speaking)
        Assert.Equal({"Four", "five"}, WordsUntilSilent())

        ' A document of more than 100000 characters is read in chunks: one more is asked for.
        Doc(String.Join(" ", Enumerable.Repeat("Word.", 20000)))
        Run(Sub() Selection.Start = 0)
        Run(Sub() panel.btnSayAll.PerformClick())
        ' Checked right after the click, without waiting: the flag for a further chunk is already
        ' set and only the first 100000 characters are taken.
        Assert.True(CBool(Field(panel, "blnGoOn")))
        Assert.Equal(100000, CStr(Field(panel, "strMainText")).Length)
    End Sub

    <Fact>
    Public Sub SaySel_ReadsTheSelectionOnlyAndAnEmptyOneNothing()
        Doc("One two three. Four five.")
        Start()
        Run(Sub()
                ' Positions 4 to 13 cover two, the space and three, without the period.
                Selection.Start = 4
                Selection.End = 13
            End Sub)
        Run(Sub() panel.btnSaySel.PerformClick())
        Wait(AddressOf Speaking)
        Assert.Equal({"two", "three"}, WordsUntilSilent())

        Run(Sub() Selection.End = Selection.Start)
        Run(Sub() panel.btnSaySel.PerformClick())
        ' The half second leaves room for speech to begin, so the False below means none began.
        Threading.Thread.Sleep(500)
        Assert.False(Speaking())
    End Sub

    <Fact>
    Public Sub SkipPauseAndStop()
        Doc("Alpha bravo charlie delta echo foxtrot golf hotel india juliet kilo. Second sentence. Third one.")
        Start()
        Run(Sub() panel.btnSayAll.PerformClick())
        ' The pause comes while the first word is shown, with ten more words left in the sentence.
        Wait(Function() Selection.Text = "Alpha")
        Run(Sub() panel.btnPause.PerformClick())
        ' While paused, the button's caption changes to the one checked here.
        Run(Sub() Assert.Equal("Прод", panel.btnPause.Text))
        Dim paused As String = Selection.Text
        Threading.Thread.Sleep(1500)
        ' Paused for a second and a half, the selection stays on the same word.
        Assert.Equal(paused, Selection.Text)
        Run(Sub() panel.btnPause.PerformClick())
        ' Skip after resuming jumps to the next sentence, so kilo, the last word of the first, is
        ' never selected.
        Run(Sub() panel.btnSkip.PerformClick())
        Dim words As New List(Of String)
        Wait(Function()
                 words.Add(Selection.Text)
                 Return Selection.Text = "Second"
             End Function)
        Assert.DoesNotContain("kilo", words)
        Run(Sub() panel.btnStop.PerformClick())
        ' Stop ends the speech within 5 and enables Say all again.
        Wait(Function() Not Speaking(), 5)
        Run(Sub() Assert.True(panel.btnSayAll.Enabled))
    End Sub

    <Fact>
    Public Sub Settings_ShownAppliedAndStored()
        Doc("Text.")
        SaveSetting(App, "Settings", "UseSAPI4", "True")
        Start()
        Run(Sub()
                panel.btnSettings.PerformClick()
                ' Opening settings makes the panel 306 high; closing them at the end brings it
                ' back to 34.
                Assert.Equal(306, panel.Height)
                Assert.True(panel.cbSAPI5.Enabled)
                panel.trbRate.Value = 5
                ' Setting a track bar's Value does not raise Scroll, so each Scroll handler is
                ' raised directly to apply and store the value.
                Raise(panel, "trbRate_Scroll", panel.trbRate, EventArgs.Empty)
                panel.trbVolume.Value = 40
                Raise(panel, "trbVolume_Scroll", panel.trbVolume, EventArgs.Empty)
                panel.chkSayPunc.Checked = True
                panel.chkAllowXML.Checked = True
                panel.cbSAPI5.SelectedIndex = 1
                panel.chkKeepTrack.Checked = False
                panel.nudSkipSent.Value = 3
            End Sub)
        Dim voice As SpeechLib.SpVoice = CType(Field(panel, "Voice"), SpeechLib.SpVoice)
        Assert.Equal(5, voice.Rate)
        Assert.Equal(40, voice.Volume)
        Assert.Equal("espeak-ng Russian", voice.Voice.GetDescription())
        ' In SpeechLib's speak flags 1 speaks asynchronously, 8 reads the text as XML and 64
        ' speaks punctuation, so the two boxes add 8 and 64.
        Assert.Equal(1 Or 8 Or 64, CInt(Field(panel, "m_speakFlags")))
        For Each s As String() In {({"Rate", "5"}), ({"Volume", "40"}), ({"SayPunctuation", "True"}), ({"AllowXML", "True"}),
                                   ({"Voice", "1"}), ({"KeepTrack", "False"}), ({"Skip", "3"})}
            Assert.Equal(s(1), GetSetting(App, "Settings", s(0)))
        Next
        Run(Sub()
                ' Choosing SAPI 4 shows its voice list, hides the wave button and stores UseSAPI5
                ' as False.
                panel.rbSAPI4.Checked = True
                Assert.True(panel.cbSAPI4.Visible)
                Assert.False(panel.btnSaveToWave.Visible)
                panel.btnSettings.PerformClick()
                Assert.Equal(34, panel.Height)
            End Sub)
        Assert.Equal("False", GetSetting(App, "Settings", "UseSAPI5"))
    End Sub

    Private Shared Function WaveHeader(ByVal path As String) As Integer()
        Dim b() As Byte = IO.File.ReadAllBytes(path)
        ' The canonical 44-byte WAVE header holds the channel count at byte 22, the sample rate at
        ' 24 and the bits per sample at 34.
        Return {BitConverter.ToInt16(b, 22), BitConverter.ToInt32(b, 24), BitConverter.ToInt16(b, 34)}
    End Function

    <Fact>
    Public Sub SaveToWave_WritesTheSelectionInTheChosenFormat()
        Doc("One two three.")
        Start()
        Dim wav As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".wav")
        Run(Sub()
                ' Format index 19 is checked below to give 2 channels at 22050 Hz and 16 bits; the
                ' selection covers One two three.
                panel.cbFormat.SelectedIndex = 19
                Selection.Start = 0
                Selection.End = 13
            End Sub)
        ' Queued as the answer to the panel's question for a file name.
        Answers.Enqueue(wav)
        Run(Sub() panel.btnSaveToWave.PerformClick())
        ' The file is read as soon as the click returns, so the writing ends within it.
        Assert.Equal({2, 22050, 16}, WaveHeader(wav))
        Assert.Contains("Генерация аудиофайла завершена успешно", Seen)
    End Sub

    <Fact>
    Public Sub SaveToWave_NoSelectionSapi4AndHidingWithABalloon()
        SaveSetting(App, "Settings", "UseSAPI4", "True")
        Doc("One two three.")
        Start()
        Run(Sub() panel.btnSaveToWave.PerformClick())
        ' With nothing selected, the save ends in the message checked here.
        Assert.Contains("Нет выделенного текста", Seen.Last())

        Run(Sub()
                Selection.Start = 0
                Selection.End = 3
            End Sub)
        ' Yes turns hiding during the save on; 2 is the balloon time, taken like the 12 in
        ' RightClickOptions_AskAndStore.
        Answers.Enqueue("Yes")
        Answers.Enqueue("2")
        Run(Sub() Raise(panel, "btnSaveToWave_MouseDown", panel.btnSaveToWave, Mouse(MouseButtons.Right)))
        Assert.Equal("True", GetSetting(App, "Settings", "HideWaving"))
        Answers.Enqueue(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".wav"))
        Run(Sub() panel.btnSaveToWave.PerformClick())
        Run(Sub()
                ' A hiding save leaves the panel hidden with its balloon icon shown, and a click
                ' on that icon shows the panel again.
                Assert.False(panel.Visible)
                Assert.True(CType(Field(panel, "niInform"), NotifyIcon).Visible)
                Raise(panel, "niInform_Click", Nothing, EventArgs.Empty)
                Assert.True(panel.Visible)
            End Sub)

        ' With SAPI 4 the button is hidden; a call of its handler meets the message.
        Run(Sub() panel.rbSAPI4.Checked = True)
        Answers.Enqueue(IO.Path.Combine(IO.Path.GetTempPath(), "never.wav"))
        ' The handler is raised directly because PerformClick does nothing on a hidden button; the
        ' last message names SAPI 4.
        Run(Sub() Raise(panel, "btnSaveToWave_Click", panel.btnSaveToWave, EventArgs.Empty))
        Assert.Contains("недоступна для SAPI 4", Seen.Last())
    End Sub

    <Fact>
    Public Sub Tray_HidesTheIconMenuShowsAndALeftClickReads()
        Doc("One two.")
        Start()
        Dim notify As NotifyIcon = CType(Field(panel, "Notify"), NotifyIcon)
        ' Going to the tray hides the panel, shows the icon and stores StartMinimized as True.
        Run(Sub() panel.btnToTray.PerformClick())
        Run(Sub()
                Assert.False(panel.Visible)
                Assert.True(notify.Visible)
            End Sub)
        Assert.Equal("True", GetSetting(App, "Settings", "StartMinimized"))
        ' A left press on the icon starts reading; a second one stops it.
        Run(Sub() Raise(panel, "Notify_MouseDown", notify, Mouse(MouseButtons.Left)))
        Wait(AddressOf Speaking)
        Run(Sub() Raise(panel, "Notify_MouseDown", notify, Mouse(MouseButtons.Left)))
        Wait(Function() Not Speaking(), 5)
        ' The third menu item shows the panel again and stores StartMinimized as False.
        Run(Sub() notify.ContextMenu.MenuItems(2).PerformClick())
        Run(Sub() Assert.True(panel.Visible))
        Assert.Equal("False", GetSetting(App, "Settings", "StartMinimized"))
    End Sub

    <Fact>
    Public Sub StartMinimized_GoesStraightToTheTray()
        ' With StartMinimized stored, the panel starts hidden.
        SaveSetting(App, "Settings", "StartMinimized", "True")
        Doc("One.")
        Start()
        Run(Sub() Assert.False(panel.Visible))
    End Sub

    <Fact>
    Public Sub Help_OpensTheHelpFileBesideTheProgram()
        Dim before As String = Opened
        Doc("One.")
        Start()
        Run(Sub() panel.btnHelp.PerformClick())
        ' Comparing lengths with the value from before the test tells when something new was
        ' opened.
        Wait(Function() Opened.Length > before.Length, 10)
        ' Backslashes become slashes so a path built Windows-style matches the combined path here.
        Assert.Contains(IO.Path.Combine(Application.StartupPath, "ttsc.chm"), Opened.Replace("\", "/"))
        Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "ttsc.chm")))
    End Sub

    Private Function About() As frmAbout
        Run(Sub() panel.btnSettings.PerformClick())
        Post(Sub() panel.btnAbout.PerformClick())
        Wait(Function() Application.OpenForms.OfType(Of frmAbout).Any())
        Dim f As frmAbout = Run(Function() Application.OpenForms.OfType(Of frmAbout).First())
        ' The form fades in; it is returned once fully opaque.
        Wait(Function() f.Opacity >= 1)
        Return f
    End Function

    <Fact>
    Public Sub About_FadesAndChecksForUpdates()
        ' This server answers True for any asked version below 05130600, so the panel's own
        ' version, compared digit by digit, is reported as older.
        Dim server As Diagnostics.Process = Diagnostics.Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(Application.StartupPath, "UpdateServer.exe") & """ 18777 05130600") With {.UseShellExecute = False})
        Try
            ' The panel runs in this process, so this proxy setting sends its web request to the
            ' local server.
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:18777")
            ' The sleeps give the server time to start listening.
            Threading.Thread.Sleep(1500)
            Doc("One.")
            Start()
            Dim f As frmAbout = About()
            Run(Sub() f.btnUpdate.PerformClick())
            Assert.Contains("Доступна более новая версия программы", Seen.Last())
        Finally
            server.Kill()
        End Try
        ' With 05130503 as the newest the answer is False, so the panel's version is at least
        ' 05130503 and below 05130600.
        server = Diagnostics.Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(Application.StartupPath, "UpdateServer.exe") & """ 18777 05130503") With {.UseShellExecute = False})
        Try
            Threading.Thread.Sleep(1500)
            Dim f As frmAbout = Run(Function() Application.OpenForms.OfType(Of frmAbout).First())
            Run(Sub() f.btnUpdate.PerformClick())
            Assert.Contains("Ваша версия программы является текущей", Seen.Last())
        Finally
            server.Kill()
        End Try
        ' Once the second server is killed nothing listens on the port, so the check fails and
        ' shows its error message.
        Threading.Thread.Sleep(500)
        Dim dlg As frmAbout = Run(Function() Application.OpenForms.OfType(Of frmAbout).First())
        Run(Sub() dlg.btnUpdate.PerformClick())
        Assert.Contains("Ошибка проверки наличия обновления", Seen.Last())
        Run(Sub() dlg.btnClose.PerformClick())
        ' The test ends only when no About form is left open.
        Wait(Function() Not Application.OpenForms.OfType(Of frmAbout).Any())
    End Sub

    <Fact>
    Public Sub About_LogoOpensTheSiteAndTheLinkAMail()
        Dim before As String = Opened
        Doc("One.")
        Start()
        Dim f As frmAbout = About()
        Run(Sub() Raise(f, "pbxLogo_Click", f.pbxLogo, EventArgs.Empty))
        ' The logo opens the program's site and the mail link a mailto address; About is opened
        ' again between the two.
        Wait(Function() Opened.Contains("http://www.program-site.example/ttsc/"), 10)
        f = About()
        Run(Sub() Raise(f, "llblMail_LinkClicked", f.llblMail, New LinkLabelLinkClickedEventArgs(Nothing)))
        Wait(Function() Opened.Contains("mailto:support@program-site.example"), 10)
    End Sub

    <Fact>
    Public Sub Skins_ListedAppliedAndImageButtonsFollowTheState()
        Doc("One two three.")
        Start()
        Run(Sub()
                ' Two skins, the no-skin entry and Plain; choosing Plain shows picture buttons in
                ' place of the buttons and a 316-high panel.
                Assert.Equal({"Без шкурки", "Plain"}, panel.cbSkins.Items.Cast(Of String)())
                panel.cbSkins.SelectedIndex = 1
                Assert.True(panel.pbxSayAll.Visible)
                Assert.False(panel.btnSayAll.Visible)
                Assert.Equal(316, panel.Height)
                ' Say all starts ready and Stop disabled, as nothing is speaking.
                Assert.Equal("ready", Field(panel, "strSayAllState"))
                Assert.Equal("disabled", Field(panel, "strStopState"))
                Raise(panel, "pbxSayAll_MouseEnter", panel.pbxSayAll, EventArgs.Empty)
                ' Entering the picture swaps in an image whose pixel at (1,1) is white.
                Assert.Equal(Color.FromArgb(255, 255, 255), CType(panel.pbxSayAll.Image, Bitmap).GetPixel(1, 1))
                Raise(panel, "pbxSettings_MouseDown", panel.pbxSettings, Mouse(MouseButtons.Left))
                ' The settings picture folds the skinned panel to 36.
                Assert.Equal(36, panel.Height)
                Raise(panel, "pbxSayAll_MouseDown", panel.pbxSayAll, Mouse(MouseButtons.Left))
            End Sub)
        Wait(AddressOf Speaking)
        Run(Sub()
                ' While speaking, Say all is shown pressed and Stop ready.
                Assert.Equal("pressed", Field(panel, "strSayAllState"))
                Assert.Equal("ready", Field(panel, "strStopState"))
            End Sub)
        Assert.Equal("Plain", GetSetting(App, "Settings", "SkinName"))
    End Sub

    <Fact>
    Public Sub Opacity_ByRightClickWithinItsBounds()
        Doc("One.")
        Start()
        Answers.Enqueue("50")
        Run(Sub() Raise(panel, "frmPanel_MouseDown", panel, Mouse(MouseButtons.Right)))
        ' An answer of 50 sets 0.5 and stores it.
        Run(Sub() Assert.Equal(0.5, panel.Opacity, 2))
        Assert.Equal("0.5", GetSetting(App, "Settings", "Opacity"))
        Answers.Enqueue("10")
        Run(Sub() Raise(panel, "frmPanel_MouseDown", panel, Mouse(MouseButtons.Right)))
        ' 10 is below what the panel accepts, and the opacity ends at 0.3.
        Run(Sub() Assert.Equal(0.3, panel.Opacity, 2))
    End Sub

    ' Mono's registry shows no later change through a key that is left open: each read closes its own.
    Private Function LoadBehavior() As Object
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(AddInKey)
            Return key.GetValue("LoadBehavior")
        End Using
    End Function

    <Fact>
    Public Sub AddInSwitches_WriteTheLoadBehavior()
        Doc("One.")
        Start()
        ' Turning bookmarks back on asks for the day limit; 7 is shown in the box text and stored.
        Answers.Enqueue("7")
        Run(Sub()
                panel.chkBookmarks.Checked = False
                panel.chkBookmarks.Checked = True
            End Sub)
        Run(Sub() Assert.Contains("∆T=7", panel.chkBookmarks.Text))
        Assert.Equal("7", GetSetting(App, "Settings", "BookmarksDeltaTime"))
        Assert.Contains("следующем запуске Word", Seen.Last())
        ' Bookmarks on registers the add-in to load with Word (3) and tells the user it applies
        ' from Word's next start.
        Assert.Equal(3, LoadBehavior())
        Run(Sub()
                panel.chkAutoStart.Checked = True
                panel.chkBookmarks.Checked = False
            End Sub)
        ' Bookmarks off with auto start on keeps 3, since the add-in is still needed to start the
        ' program.
        Assert.Equal(3, LoadBehavior())
        Assert.Equal("True", GetSetting(App, "Settings", "AutoLoadUnload"))
        Run(Sub() panel.chkAutoStart.Checked = False)
        ' With both off, the add-in is set not to load.
        Assert.Equal(0, LoadBehavior())
    End Sub

    <Fact>
    Public Sub Quit_EndsTheProgram()
        ' Left and Top 0 put the panel at the screen's corner, so the fixed click point below
        ' lands on the panel itself.
        SaveSetting(App, "Settings", "Left", "0")
        SaveSetting(App, "Settings", "Top", "0")
        Dim info As New ProcessStartInfo("mono", """" & IO.Path.Combine(Application.StartupPath, App & ".exe") & """") With {.UseShellExecute = False}
        ' The program gets its document through WORD_DOCUMENT, which Word's application opens on
        ' first use.
        info.EnvironmentVariables("WORD_DOCUMENT") = Doc("One.").FullName
        Using program As Diagnostics.Process = Diagnostics.Process.Start(info)
            ' The splash covers the buttons until the panel has started; then the click meets Quit.
            Dim clicks As Integer = 0
            ' Each turn waits 2 seconds for an exit before clicking and gives up after 20 clicks,
            ' about 40 seconds.
            Do Until program.WaitForExit(2000) OrElse clicks = 20
                Diagnostics.Process.Start("xdotool", "mousemove 424 14 click 1").WaitForExit()
                clicks += 1
            Loop
            Assert.True(program.HasExited)
        End Using
    End Sub

    <Fact>
    Public Sub RightClickOptions_AskAndStore()
        Doc("One.")
        Start()
        Answers.Enqueue("No")
        ' No to the tray button's question stores MaximizeWord as False.
        Run(Sub() Raise(panel, "btnToTray_MouseDown", panel.btnToTray, Mouse(MouseButtons.Right)))
        Assert.Equal("False", GetSetting(App, "Settings", "MaximizeWord"))
        Answers.Enqueue("Yes")
        ' Yes to the format label's question switches to SAPI 4.
        Run(Sub() Raise(panel, "lblFormat_MouseDown", panel.lblFormat, Mouse(MouseButtons.Right)))
        Assert.Equal("True", GetSetting(App, "Settings", "UseSAPI4"))
        Answers.Enqueue("Yes")
        Answers.Enqueue("70")
        Run(Sub() Raise(panel, "btnSaveToWave_MouseDown", panel.btnSaveToWave, Mouse(MouseButtons.Right)))
        Assert.Contains("Недопустимое значение", Seen.Last())
        ' 70 is refused with a message and BaloonTipTime stays unset, so the default 5 given to
        ' GetSetting comes back.
        Assert.Equal("5", GetSetting(App, "Settings", "BaloonTipTime", "5"))
        Answers.Enqueue("Yes")
        Answers.Enqueue("12")
        Run(Sub() Raise(panel, "btnSaveToWave_MouseDown", panel.btnSaveToWave, Mouse(MouseButtons.Right)))
        ' 12 is accepted and stored, with HideWaving True.
        Assert.Equal("12", GetSetting(App, "Settings", "BaloonTipTime"))
        Assert.Equal("True", GetSetting(App, "Settings", "HideWaving"))
    End Sub
End Class
