' Runs a small always-on-top panel that reads the text of the active Word document aloud through a
' SAPI 5 voice or, when enabled, a SAPI 4 engine, moving Word's selection along with each spoken
' word and optionally writing a selection to a wave file. frmPanel_Load restores every option from
' the stored settings and fills the engine, format and device lists, then the one-shot Starter
' timer applies the skin, picks the engine and sets blnWorking, which most option handlers wait
' for before they save anything. Reading starts in btnSayAll_Click or btnSaySel_Click; the
' engine's start, word and end events set blnSpeaking and move the selection, and SetState brings
' buttons, tray menu items and skin pictures in line with that state before handing focus back to
' Word. Long documents are read in 100000-character chunks that the end-of-stream handlers chain
' while blnGoOn is set. Errors passed to ErrorHandler show a message and end the program.
Option Strict Off
Option Explicit On

Imports SpeechLib, Microsoft.Win32

''' <summary>
''' ComVisible(False) keeps this form out of COM even when the assembly's other types are exposed to
''' COM.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class frmPanel
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' With True, ActivateWord reads and restores the state of Word's active document window and
    ''' activates it by that window's caption; with False it works with Word's application window
    ''' instead.
    ''' </summary>
    Dim blnXP As Boolean = True
    ''' <summary>
    ''' Set by btnSayAll_Click when it read a full 100000-character chunk, so more text may follow;
    ''' Voice_EndStream and SAPI4_Voice_Stop then call btnSayAll_Click again, and btnStop_Click
    ''' clears it to end the chain.
    ''' </summary>
    Dim blnGoOn As Boolean = False

    ''' <summary>
    ''' Created in SAPI5_Start, where its events are hooked with AddHandler; all SAPI 5 speaking,
    ''' skipping, pausing, device and format changes and the wave export go through this object.
    ''' </summary>
    Dim WithEvents Voice As SpeechLib.SpVoice
    ''' <summary>
    ''' Created in SAPI4_Start, which frmPanel_Load calls only when the UseSAPI4 setting is True;
    ''' the handlers address it in their intSAPI = 4 branches.
    ''' </summary>
    Dim WithEvents V4 As DirectSS.DirectSS
    ''' <summary>
    ''' Passed to every Voice.Speak of document text; built in frmPanel_Load and then changed bit by
    ''' bit by the XML and punctuation check box handlers, which keep the asynchronous flag set.
    ''' </summary>
    Dim m_speakFlags As SpeechVoiceSpeakFlags

    ' Используется для проверки наличия звуковых устройств
    Private Const strNoAudioOutput As String = _
                                        "Нет доступных устройств аудиовывода"

    ' Используется для включения иконки в области уведомлений
    Private WithEvents Notify As System.Windows.Forms.NotifyIcon = New NotifyIcon
    ''' <summary>
    ''' Nine tray menu items, indexes 0 to 8 in the order of the strMenu and ehMenu arrays in
    ''' frmPanel_Load; SetState and btnAbout_Click address them by index, so that order must be
    ''' kept.
    ''' </summary>
    Dim mnuItms(8) As MenuItem

    'Переменная, используемая для задания временного текущего документа
    Dim strCurDoc As String = ""

    'Are we using SAPI version 4?
    Dim blnSAPI4Present As Boolean = False
    ''' <summary>
    ''' Either 4 or 5; set by rbSAPI4_CheckedChanged and consulted by nearly every handler to pick
    ''' V4 or Voice. The word handlers end the program when an event arrives from the engine that
    ''' does not match it.
    ''' </summary>
    Dim intSAPI As Integer = 5

    'Need this variable so that TTS won't turn off when unloading voices
    Dim blnSAPI4Resetting As Boolean = False

    'Where does the spoken text start in the document?
    Dim intSelectionStart As Integer = 0

    ' Used to fill Format combo box with appropriate values
    Dim strFormat(36) As SpeechLib.SpeechAudioFormatType, intIndex As Integer = 0

    'Are we going to hide the panel when starting?
    Dim blnHide As Boolean = False

    'Are we speaking?
    Dim blnSpeaking As Boolean = False

    'Are we paused?
    Dim blnPaused As Boolean = False

    'What is the main text to be spoken?
    Dim strMainText As String = ""

    'Are we waiting for startup, do not perform some of the code until set to true
    Dim blnWorking As Boolean = False

    'Are we showing 'About' form?
    Dim blnShowingAbout As Boolean = False

    'What voice was selected before the current one to catch error during voice change
    Dim intPrevSAPI4VoiceSelection As Integer = -1

    'Показывать ли напоминание о том, что надстройку надо будет перезапускать вручную
    Dim blnWordRestartRequired As Boolean = False

    ' Используется для хранения данных со скинами
    Dim strSayAllEnabled As String
    ''' <summary>
    ''' The image paths for each skinned button are filled in SkinMe as strSkinPath plus a file name
    ''' from the Buttons table of Skin.xml; they stay Nothing while no skin has been applied.
    ''' </summary>
    Dim strSayAllHover As String
    Dim strSayAllPressed As String
    Dim strSayAllDisabled As String
    ''' <summary>
    ''' Each *State string holds "ready", "pressed" or "disabled". SetState and SkinMe write them;
    ''' the picture box mouse handlers change images or act only in the states they test, and a
    ''' disabled picture passes its clicks to frmPanel_MouseDown.
    ''' </summary>
    Dim strSayAllState As String

    Dim strSaySelEnabled As String
    Dim strSaySelHover As String
    Dim strSaySelPressed As String
    Dim strSaySelDisabled As String
    Dim strSaySelState As String

    Dim strSkipEnabled As String
    Dim strSkipHover As String
    Dim strSkipPressed As String
    Dim strSkipDisabled As String
    Dim strSkipState As String

    Dim strPauseEnabled As String
    Dim strPauseHover As String
    Dim strPausePressed As String
    Dim strPauseDisabled As String
    Dim strPauseState As String

    Dim strStopEnabled As String
    Dim strStopHover As String
    Dim strStopPressed As String
    Dim strStopDisabled As String
    Dim strStopState As String

    Dim strSettingsEnabled As String
    Dim strSettingsHover As String
    Dim strSettingsPressed As String
    Dim strSettingsDisabled As String
    Dim strSettingsState As String

    ''' <summary>
    ''' Used only with a skin: True while the form shows the whole panel with the settings area,
    ''' False while it shows only the control panel.
    ''' </summary>
    Dim blnShowingSettings As Boolean = False
    Dim strQuitEnabled As String
    Dim strQuitHover As String
    Dim strQuitPressed As String
    Dim strQuitDisabled As String
    Dim strQuitState As String
    ''' <summary>
    ''' Sizes of the collapsed control panel and of the whole panel, read by SkinMe from the
    ''' ControlPanel and Everything rows of the Forms table.
    ''' </summary>
    Dim intControlPanelHeight As Integer
    Dim intControlPanelWidth As Integer
    Dim intWholePanelHeight As Integer
    Dim intWholePanelWidth As Integer
    ''' <summary>
    ''' Offsets from the Settings table of Skin.xml that MoveSettings adds to the unskinned position
    ''' of every settings control.
    ''' </summary>
    Dim intSettingsDeltaX As Integer
    Dim intSettingsDeltaY As Integer
    ''' <summary>
    ''' Background images and TransparencyKey colours for the two skinned sizes;
    ''' pbxSettings_MouseDown swaps between them without reading Skin.xml again.
    ''' </summary>
    Dim imgControlPanel As Image
    Dim imgWholePanel As Image
    Dim colControlPanel As Color
    Dim colWholePanel As Color
    ''' <summary>
    ''' Folder of the current skin, ending with a separator so that file names from Skin.xml can be
    ''' appended directly.
    ''' </summary>
    Dim strSkinPath As String
    ''' <summary>
    ''' Set by ListSkins at start and by cbSkins_SelectedIndexChanged later; SkinMe reads it to
    ''' choose between the plain and the skinned look, and SetState only touches pictures while it
    ''' is True.
    ''' </summary>
    Dim blnSkinUsed As Boolean = False

    'Зачитывать ли вообще всё, или начинать с курсора
    Dim blnSayAll As Boolean = False

    'Развёртывать ли окно Word'а после его свёртывания?
    Dim blnMaximize As Boolean = True

    'Использовать SAPI 4 по умолчанию?
    Dim blnUseSAPI4 As Boolean = False

    'Прятать ли панель управления программы на время генерации аудиофайла
    Dim blnHideWaving As Boolean = False
    ''' <summary>
    ''' False only while btnSaveToWave_Click has hidden the panel for an export; niInform_Click sets
    ''' it back, and tmrBaloon_Tick uses it to decide whether the tray icon stays.
    ''' </summary>
    Dim blnPanelVisible As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' frmPanel_Load has no Handles clause, so this AddHandler is the only thing that connects
        ' it to the Load event.
        AddHandler Load, AddressOf frmPanel_Load
    End Sub

    ''' <summary>
    ''' Starts the panel: the engines and their lists, the tray menu, every stored setting and the
    ''' skins, with the splash shown; Starter_Tick finishes the start.
    ''' </summary>
    Private Sub frmPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The assembly name is the application key for GetSetting and SaveSetting, so every option
        ' lives in one "Settings" section named after the program; the same name becomes the tray
        ' tooltip.
        Dim strApp As String = Reflection.Assembly.GetExecutingAssembly.GetName.Name
        Try
            ' The splash covers the buttons until Starter_Tick. The form is not disabled meanwhile:
            ' under Mono a form enabled again passes no clicks to its controls.
            lblSplash.Visible = True
            ' DoEvents lets the splash label paint before the slower engine start below blocks the
            ' message loop.
            Application.DoEvents()
            ' The defaults are the current position, so a first start keeps the designer position;
            ' a stored value that is not a number makes CInt throw, which ends in ErrorHandler.
            Me.Left = CInt(GetSetting(strApp, "Settings", "Left", CStr(Me.Left)))
            Me.Top = CInt(GetSetting(strApp, "Settings", "Top", CStr(Me.Top)))

            ' The add-in reads both paths: Bookmarks.xsd lies beside the program, which it starts.
            SaveSetting(strApp, "Settings", "AssemblyPath", Application.StartupPath)
            SaveSetting(strApp, "Settings", "AssemblyExePath", Application.ExecutablePath)
            ' Word loads the add-in at its start only with LoadBehavior 3; otherwise a feature
            ' switched on here works from Word's next start.
            Dim reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Office\\Word\\Addins\\TTSCStarter.Connect")
            ' A restart is counted as needed when the add-in key is absent or its LoadBehavior is
            ' anything but 3; the auto-start and bookmark handlers decide from this value whether
            ' to show their reminder.
            blnWordRestartRequired = reg Is Nothing OrElse CInt(reg.GetValue("LoadBehavior", 0)) <> 3
            If Not reg Is Nothing Then reg.Close()

            ' blnHide is only read here; Starter_Tick acts on it and sends the panel to the tray.
            blnHide = CBool(GetSetting(strApp, "Settings", "StartMinimized", "False"))
            blnMaximize = CBool(GetSetting(strApp, "Settings", "MaximizeWord", "True"))
            ' UseSAPI4 decides only whether SAPI4_Start runs below; whether SAPI 4 becomes the
            ' active engine is the separate UseSAPI5 setting read in Starter_Tick.
            blnUseSAPI4 = CBool(GetSetting(strApp, "Settings", "UseSAPI4", "False"))
            blnHideWaving = CBool(GetSetting(strApp, "Settings", "HideWaving", "False"))
            ' Setting Checked raises the CheckedChanged handlers; all of them except
            ' chkAllowXML_CheckedChanged return at once because blnWorking is still False, so
            ' these values are not written straight back.
            chkKeepTrack.Checked = CBool(GetSetting(strApp, "Settings", "KeepTrack", "True"))
            chkFromCursor.Checked = CBool(GetSetting(strApp, "Settings", "ReadFromCursor", "False"))
            chkAutoScroll.Checked = CBool(GetSetting(strApp, "Settings", "AutoScroll", "True"))
            chkAllowXML.Checked = CBool(GetSetting(strApp, "Settings", "AllowXML", "False"))
            chkSayPunc.Checked = CBool(GetSetting(strApp, "Settings", "SayPunctuation", "False"))
            ' A stored Skip value outside the range of the numeric control makes the assignment
            ' throw, which ends the start in ErrorHandler.
            nudSkipSent.Value = CDec(GetSetting(strApp, "Settings", "Skip", "1"))
            chkAutoStart.Checked = CBool(GetSetting(strApp, "Settings", "AutoLoadUnload", "False"))
            chkBookmarks.Checked = CBool(GetSetting(strApp, "Settings", "Bookmarks", "True"))
            ' The caption carries the bookmark retention days; chkBookmarks_CheckedChanged
            ' rebuilds it the same way whenever the days change.
            chkBookmarks.Text = " Закладки (∆T=" & GetSetting(strApp, "Settings", "BookmarksDeltaTime", "30") & ")"
            ' The flags are built directly here because the punctuation handler is held back by
            ' blnWorking. Example: AllowXML on and SayPunctuation off give SVSFlagsAsync Or
            ' SVSFIsXML with SVSFNLPSpeakPunc cleared.
            m_speakFlags = SpeechVoiceSpeakFlags.SVSFlagsAsync Or _
                CType(IIf(chkAllowXML.Checked, SpeechVoiceSpeakFlags.SVSFIsXML, SpeechVoiceSpeakFlags.SVSFIsNotXML), SpeechVoiceSpeakFlags)
            m_speakFlags = SetOrClearFlag(chkSayPunc.CheckState, m_speakFlags, SpeechVoiceSpeakFlags.SVSFNLPSpeakPunc)

            ' SAPI 5 is always set up, also when SAPI 4 will be used, since the format list,
            ' device list and wave export work only through Voice.
            SAPI5_Start()
            If blnUseSAPI4 Then SAPI4_Start()

            'Меню значка в области уведомлений
            Dim strMenu() As String = {"Прочитать всё", "Прочитать выделенное", "Показать панель", "Пропустить", _
                                       "Пауза", "Стоп", "Настройки", "О программе", "Выход"}
            Dim ehMenu() As EventHandler = {AddressOf btnSayAll_Click, AddressOf btnSaySel_Click, AddressOf ShowPanel, _
                                            AddressOf btnSkip_Click, AddressOf btnPause_Click, AddressOf btnStop_Click, _
                                            AddressOf btnSettings_Click, AddressOf btnAbout_Click, AddressOf btnQuit_Click}
            ' A click on a tray item runs the same handler as the matching panel button; ShowPanel
            ' has no button of its own.
            Notify.ContextMenu = New ContextMenu
            Dim intI As Integer
            ' The bound 8 matches the nine entries of strMenu, ehMenu and mnuItms; index 0 is
            ' SayAll, 2 shows the panel and 8 quits.
            For intI = 0 To 8
                mnuItms(intI) = New MenuItem(strMenu(intI), ehMenu(intI))
                Notify.ContextMenu.MenuItems.Add(mnuItms(intI))
            Next intI
            Notify.Icon = NotifyIcon.Icon
            ' The tooltip starts as the program name; SetState later appends the current state to
            ' it.
            Notify.Text = strApp

            ListSkins()
            ' The timer fires once and switches itself off in Starter_Tick; until then blnWorking
            ' stays False, so the handlers triggered above do only their unguarded part.
            Starter.Enabled = True
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка запуска программы")
        End Try
    End Sub

    ''' <summary>
    ''' Creates the SAPI 5 voice and fills its lists in GetVoices and GetAudioOutputs order; the
    ''' stored voice, format and device are chosen through their combo handlers.
    ''' </summary>
    Private Sub SAPI5_Start()
        Dim strApp As String = Reflection.Assembly.GetExecutingAssembly.GetName.Name
        Voice = New SpVoice
        AddHandler Voice.StartStream, AddressOf Voice_StartStream
        AddHandler Voice.EndStream, AddressOf Voice_EndStream
        AddHandler Voice.Word, AddressOf Voice_Word
        AddHandler Voice.VoiceChange, AddressOf Voice_VoiceChange
        Dim intI As Integer
        ' GetVoices is queried again for each item; combo index i is token i of that list, which
        ' cbSAPI5_SelectedIndexChanged relies on when it picks Item(SelectedIndex).
        For intI = 0 To Voice.GetVoices("", "").Count - 1
            cbSAPI5.Items.Add(Voice.GetVoices("", "").Item(intI).GetDescription(0))
        Next intI
        AddItemToFmtCB()
        ' The format comes before the device: the device handler applies the chosen format.
        cbFormat.SelectedIndex = CInt(GetSetting(strApp, "Settings", "AudioOutputStream", "18"))
        ' With no output device only a placeholder item is added and no index is chosen, so
        ' cbOutput_SelectedIndexChanged does not run and the voice keeps its default output.
        If Voice.GetAudioOutputs("", "").Count = 0 Then
            cbOutput.Items.Add(strNoAudioOutput)
        Else
            For intI = 0 To Voice.GetAudioOutputs("", "").Count - 1
                cbOutput.Items.Add(Voice.GetAudioOutputs("", "").Item(intI).GetDescription(0))
            Next intI
            ' This raises cbOutput_SelectedIndexChanged while intSAPI still has its initial 5,
            ' which sets the device, applies the chosen format again and saves the index; an index
            ' beyond the device count throws.
            cbOutput.SelectedIndex = CInt(GetSetting(strApp, "Settings", "AudioOutputDevice", "0"))
        End If
        ' Selecting the stored voice raises cbSAPI5_SelectedIndexChanged, which sets Voice.Voice
        ' and writes the index back.
        cbSAPI5.SelectedIndex = CInt(GetSetting(strApp, "Settings", "Voice", "0"))
        trbRate.Value = CInt(GetSetting(strApp, "Settings", "Rate", "0"))
        ' A TrackBar raises Scroll only when the user moves it, so the value is copied to Voice by
        ' hand here; the same holds for the volume two lines down.
        Voice.Rate = trbRate.Value
        trbVolume.Value = CInt(GetSetting(strApp, "Settings", "Volume", "100"))
        Voice.Volume = trbVolume.Value
    End Sub

    ''' <summary>
    ''' Creates the SAPI 4 engine, lists its engines and selects the stored one; with no engine the
    ''' panel stays with SAPI 5.
    ''' </summary>
    Private Sub SAPI4_Start()
        ' The handlers are attached before any engine is selected, so the test speech in
        ' cbSAPI4_SelectedIndexChanged already reaches them; blnSAPI4Resetting makes
        ' SAPI4_WordRead and SetState pass over it.
        V4 = New DirectSS.DirectSS
        AddHandler V4.AudioStart, AddressOf SAPI4_Voice_Start
        AddHandler V4.AudioStop, AddressOf SAPI4_Voice_Stop
        AddHandler V4.WordPosition, AddressOf SAPI4_WordRead
        Dim intI As Integer
        ' Engines are numbered from 1 to CountEngines, so combo index i stands for engine i + 1,
        ' which is how cbSAPI4_SelectedIndexChanged calls Select.
        For intI = 1 To V4.CountEngines
            cbSAPI4.Items.Add(V4.ModeName(intI))
        Next intI
        ' With no engine blnSAPI4Present stays False, and Starter_Tick checks rbSAPI5 whatever the
        ' UseSAPI5 setting says.
        If cbSAPI4.Items.Count = 0 Then Exit Sub
        blnSAPI4Present = True
        ' This selection raises cbSAPI4_SelectedIndexChanged while intPrevSAPI4VoiceSelection is
        ' still -1, so a failing engine here takes that handler's start-up path, which saves
        ' another index and ends the program.
        cbSAPI4.SelectedIndex = CInt(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SAPI4Voice", "0"))
    End Sub


    ''' <summary>
    ''' The Try has only a Finally, which holds the exit steps. End stops the process at once
    ''' without closing the form or disposing its components, which is why the tray icon is hidden
    ''' first.
    ''' </summary>
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        'Выход из программы
        Try
        Finally
            Notify.Visible = False
            Application.DoEvents()
            End
        End Try
    End Sub


    ''' <summary>
    ''' Shows the panel (it may be hidden in the tray) and toggles the settings area by the form's
    ''' height: above 50 it shrinks to 34 pixels and disables the settings controls, below 50 it
    ''' grows to 306 and enables them. A height of exactly 50 matches neither case and only returns
    ''' focus to Word.
    ''' </summary>
    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        Try
            Me.Show()
            ' The tray icon goes away because the panel itself is visible again.
            Notify.Visible = False
            'Скрываем, если текущая высота больше высоты панели без кнопок SaySel, SayAll и т.д., показываем в ином случае
            Select Case Me.Height
                Case Is > 50
                    '+++++ Start of: Hide settings! +++++

                    Me.Height = 34

                    ' The same list of settings controls is disabled in btnSayAll_Click,
                    ' btnSaySel_Click, SkinMe and pbxSettings_MouseDown and enabled again in the
                    ' show branch; a new settings control has to be added to each of these places.
                    rbSAPI4.Enabled = False
                    rbSAPI5.Enabled = False
                    cbSAPI4.Enabled = False
                    cbSAPI5.Enabled = False
                    cbFormat.Enabled = False
                    trbRate.Enabled = False
                    trbVolume.Enabled = False
                    cbOutput.Enabled = False
                    chkKeepTrack.Enabled = False
                    chkFromCursor.Enabled = False
                    chkAutoScroll.Enabled = False
                    chkAllowXML.Enabled = False
                    chkSayPunc.Enabled = False
                    nudSkipSent.Enabled = False
                    btnSaveToWave.Enabled = False
                    btnToTray.Enabled = False
                    btnHelp.Enabled = False
                    ' Closing the settings also clears blnHide and saves StartMinimized as False,
                    ' so the next start shows the panel instead of sending it to the tray.
                    blnHide = False
                    chkBookmarks.Enabled = False
                    chkAutoStart.Enabled = False
                    btnAbout.Enabled = False

                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                "Settings", "StartMinimized", _
                                CStr(blnHide))

                    ActivateWord()

                    '----- End of: Hide settings! -----

                    '+++++ Start of: Show settings! +++++

                Case Is < 50

                    ' 306 is the full unskinned height; with a skin the sizes come from Skin.xml
                    ' through pbxSettings_MouseDown instead.
                    Me.Height = 306
                    rbSAPI4.Enabled = True
                    rbSAPI5.Enabled = True
                    cbSAPI4.Enabled = True
                    cbSAPI5.Enabled = True
                    cbFormat.Enabled = True
                    trbRate.Enabled = True
                    trbVolume.Enabled = True
                    cbOutput.Enabled = True
                    chkKeepTrack.Enabled = True
                    chkFromCursor.Enabled = True
                    chkAutoScroll.Enabled = True
                    chkAllowXML.Enabled = True
                    chkSayPunc.Enabled = True
                    nudSkipSent.Enabled = True
                    btnSaveToWave.Enabled = True
                    btnToTray.Enabled = True
                    btnHelp.Enabled = True
                    chkBookmarks.Enabled = True
                    chkAutoStart.Enabled = True
                    btnAbout.Enabled = True
                    '----- End of: Show settings! -----
            End Select
            ActivateWord()
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка отображения/скрытия настроек")
        End Try
    End Sub

    ''' <summary>
    ''' Also called from the skin picture boxes while their button is disabled or pressed, so a
    ''' click there still drags the panel or, with the right button, asks for the opacity.
    ''' </summary>
    Private Sub frmPanel_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Select Case eventArgs.Button
            Case MouseButtons.Left
                Try
                    'Это позволяет перетаскивать панель мышью
                    ReleaseCapture()
                    ' A caption click sent to the window starts the system's own window drag, and
                    ' the call returns only when the drag ends, so the Left and Top saved next are
                    ' where the panel was dropped.
                    SendMessage(Me.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Left", CStr(Me.Left))
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Top", CStr(Me.Top))
                    Application.DoEvents()
                Catch ex As Exception
                    ErrorHandler(ex, "Ошибка перемещения панели")
                End Try
            Case MouseButtons.Right
                Try
                    'Если не TopMost, то InputBox может спрятаться.
                    Me.TopMost = False
                    Me.Activate()
                    Me.BringToFront()

                    ' The answer is a percentage: 70 gives an opacity of 0.7, and anything under
                    ' 30 is raised to 0.3 by the next line. An empty or non-numeric answer makes
                    ' CInt throw; the Catch leaves the sub, so only the Finally runs and the focus
                    ' steps after the Select are skipped.
                    Me.Opacity = CInt(InputBox("Введите прозрачность [30..100%]", , Me.Opacity * 100)) / 100
                    If Me.Opacity < 0.3 Then Me.Opacity = 0.3
                    ' The saved value is the fraction, such as 0.7, which Starter_Tick assigns
                    ' straight to Opacity at the next start.
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Opacity", Me.Opacity.ToString)
                Catch excc As Exception
                    Exit Sub
                Finally
                    Me.TopMost = True
                    Application.DoEvents()
                End Try
        End Select
        ' Every path through the Select, a middle click included, ends by putting the panel on top
        ' again and returning focus to Word.
        Me.TopMost = True
        ActivateWord()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Restores Word when it is minimized, maximized or normal as blnMaximize says, and activates
    ''' it, so focus returns to the document after each panel action; SetState and most handlers end
    ''' with this call. Any failure, such as Word having been closed, goes to ErrorHandler and ends
    ''' the program.
    ''' </summary>
    Private Sub ActivateWord()
        ' MAXIMIZE is True, so the two Case labels below cover both values of blnMaximize.
        Const MAXIMIZE As Boolean = True
        Try
            If Not blnXP Then
                If WordGlobal_definst.Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMinimize Then
                    Select Case blnMaximize
                        Case False
                            WordGlobal_definst.Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateNormal
                        Case MAXIMIZE
                            WordGlobal_definst.Application.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMaximize
                    End Select
                End If
            Else
                ' A window that is not minimized keeps its state; only a minimized one is
                ' restored.
                If WordGlobal_definst.ActiveWindow.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMinimize Then
                    Select Case blnMaximize
                        Case False
                            WordGlobal_definst.ActiveWindow.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateNormal
                        Case MAXIMIZE
                            WordGlobal_definst.ActiveWindow.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMaximize
                    End Select
                End If
            End If

            If Not blnXP Then
                ' AppActivate finds the window by its title text, so the caption read from Word
                ' decides which window comes forward.
                AppActivate(WordGlobal_definst.Application.Caption)
            Else
                AppActivate(WordGlobal_definst.ActiveWindow.Caption)
            End If

        Catch ex As Exception
            ErrorHandler(ex, "Ошибка передачи фокуса Word'у")
        End Try
    End Sub

    ''' <summary>
    ''' Brings the panel forward so the message is not hidden behind Word, shows a message chosen by
    ''' Err.Number and then always ends the program, whatever the error was.
    ''' </summary>
    Private Sub ErrorHandler(ByVal eR As Exception, ByVal strHeader As String)
        Dim strMsgBox As String = ""

        Me.Show()
        Me.TopMost = True
        Me.Activate()
        Me.BringToFront()

        ' Err.Number is the number the runtime set when the calling Catch took the exception, so
        ' eR supplies only the message text. 4248 gets the message about no open Word document,
        ' 462 its own message, and every other number the caller's header, the number and the
        ' exception text.
        Select Case Err.Number
            Case 4248
                strMsgBox = "В MS Word отсутствуют открытые документы" & ControlChars.NewLine & ControlChars.NewLine & "Завершение работы программы"
                MsgBox(strMsgBox, MsgBoxStyle.Critical)
            Case 462
                'Данный код ошибки возникает, если закрыть Word без закрытия
                'его объекта Application
                strMsgBox = "Необходимый экземпляр MS Word более недоступен" & ControlChars.NewLine & ControlChars.NewLine & _
                "Завершение работы программы"
                MsgBox(strMsgBox, MsgBoxStyle.Critical)
            Case Else
                strMsgBox = strHeader & ControlChars.NewLine & ControlChars.NewLine & "Ошибка №" & Err.Number & ": " & eR.Message & ControlChars.NewLine & ControlChars.NewLine & "Завершение работы программы"
                MsgBox(strMsgBox, MsgBoxStyle.Critical)
        End Select

        ' The tray icon is hidden before End for the same reason as in btnQuit_Click.
        Notify.Visible = False
        Application.DoEvents()
        End
    End Sub
    ''' <summary>
    ''' Selects the chosen engine and makes it speak a short test text, so an engine that cannot
    ''' work fails inside this Try; blnSAPI4Resetting stays True meanwhile so SetState and
    ''' SAPI4_WordRead ignore the audio events of that test.
    ''' </summary>
    Private Sub cbSAPI4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSAPI4.SelectedIndexChanged
        Try
            blnSAPI4Resetting = True
            ' Select takes the 1-based engine number, hence SelectedIndex + 1: combo item 0 is
            ' engine 1.
            V4.Select(cbSAPI4.SelectedIndex + 1)
            Application.DoEvents()
            V4.AudioReset()
            Application.DoEvents()
            V4.Speak("1")
            V4.Select(cbSAPI4.SelectedIndex + 1)
            V4.Speak(" ")
            Application.DoEvents()
            'Determine SAPI 4 voice characteristics
            If intSAPI = 4 Then
                ' The sliders take the engine's own ranges only while SAPI 4 is the active engine;
                ' otherwise they keep the SAPI 5 ranges, and rbSAPI4_CheckedChanged loads the
                ' engine ranges when the user switches.
                trbVolume.Minimum = V4.MinVolumeRight
                trbVolume.Maximum = V4.MaxVolumeRight
                ' Ticks are a twentieth and the large step a tenth of the range: a range of 0 to
                ' 1000 gives a tick every 50 and a step of 100, and the small step equals the
                ' large one.
                trbVolume.TickFrequency = (trbVolume.Maximum - trbVolume.Minimum) \ 20
                trbVolume.Value = V4.VolumeRight
                trbVolume.LargeChange = (trbVolume.Maximum - trbVolume.Minimum) \ 10
                trbVolume.SmallChange = trbVolume.LargeChange
                tbxVolume.Text = trbVolume.Value.ToString

                trbRate.Minimum = V4.MinSpeed
                'Value can't be more than 300
                trbRate.Maximum = V4.MaxSpeed
                ' Example: an engine reporting 50 to 500 gets a slider of 50 to 300, with
                ' TickFrequency (300-50)\20 = 12, LargeChange 25 and SmallChange 12.
                If trbRate.Maximum > 300 Then
                    trbRate.Maximum = 300
                End If
                trbRate.TickFrequency = (trbRate.Maximum - trbRate.Minimum) \ 20
                trbRate.Value = V4.Speed
                trbRate.LargeChange = (trbRate.Maximum - trbRate.Minimum) \ 10
                trbRate.SmallChange = trbRate.LargeChange \ 2
                tbxRate.Text = trbRate.Value.ToString
            End If

            ' The flag is cleared only on success; after a failure the reselection in the Catch
            ' runs this handler again, which sets and clears it once more.
            blnSAPI4Resetting = False
            Application.DoEvents()
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", _
                        "SAPI4Voice", _
                        CStr(cbSAPI4.SelectedIndex))
            'Need to set here in case user tries to change voices on start
            intPrevSAPI4VoiceSelection = cbSAPI4.SelectedIndex
            Application.DoEvents()
        Catch excc As Exception
            ' -1 means no engine has been accepted yet in this run, so the failure came from the
            ' selection made by SAPI4_Start during start-up.
            If intPrevSAPI4VoiceSelection = -1 Then
                'Set focus back at main form
                Me.TopMost = True
                Me.BringToFront()
                MsgBox("Не удалось инициализировать программу" & _
                        ControlChars.NewLine & ControlChars.NewLine & "Движок '" & _
                        CStr(cbSAPI4.SelectedItem) & _
                        "' не поддерживается программой. При перезапуске будет произведена попытка использовать другой движок. Если никакой другой SAPI 4 совместимый движок не установлен в системе - удалите текущий и установите движки, ссылки на дистрибутивы которых расположены на сайте программы." & _
                        ControlChars.NewLine & ControlChars.NewLine & "Завершение работы программы", _
                        MsgBoxStyle.Critical)
                'Нужно, чтобы случай, когда дефолтное значение через regedit
                'выставлялось больше, чем числом установленных движков, даром не выяснилось.
                If cbSAPI4.SelectedIndex = (cbSAPI4.Items.Count - 1) Then
                    ' A failing last engine resets the stored index to 0 before the program ends.
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SAPI4Voice", "0")
                    End
                End If
                ' Any other failing engine stores the last index, so the next start tries the last
                ' engine. With three engines, a failure at 0 leads to 2, and a failure at 2 leads
                ' back to 0.
                SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SAPI4Voice", CStr(cbSAPI4.Items.Count - 1))
                Application.DoEvents()
                End
            Else
                'Set focus back at main form
                Me.TopMost = True
                Me.BringToFront()
                MsgBox("Ошибка смены голоса №" & Err.Number & ": " & excc.Message & ControlChars.NewLine & ControlChars.NewLine & "К сожалению, данный голосовой движок не поддерживается", MsgBoxStyle.Critical)
                ' Setting the previous index re-enters this handler, which selects and tests that
                ' engine again.
                cbSAPI4.SelectedIndex = intPrevSAPI4VoiceSelection
                btnSettings.Focus()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' SAPI 5 word event: moves Word's selection to the word being spoken. The document name check
    ''' and the offset in intSelectionStart tie each event to the text that btnSayAll_Click or
    ''' btnSaySel_Click read.
    ''' </summary>
    Private Sub Voice_Word(ByVal StreamNum As Integer, ByVal StreamPos As Object, ByVal Pos As Integer, ByVal Length As Integer)
        Try
            ' This handler belongs to Voice, so a word event while intSAPI is 4 is treated as an
            ' impossible state and the program ends after the message.
            If intSAPI = 4 Then
                Me.Activate()
                Me.BringToFront()
                MsgBox("Странно, не должно быть такого... Свяжитесь с автором программы!" & ControlChars.NewLine & ControlChars.NewLine & "Завершение работы программы", MsgBoxStyle.OkOnly)
                End
            End If

            'Exit if the document changed
            If strCurDoc <> WordGlobal_definst.ActiveDocument.FullName Then Exit Sub
            ' Pos counts characters inside the spoken string, so intSelectionStart is added to
            ' turn it into a document position. Example: speech began at document offset 1200 and
            ' the word is at Pos 35, so Start moves to 1235. Moving Start past the old End also
            ' moves End there, which leaves a collapsed selection unless KeepTrack extends it.
            WordGlobal_definst.Selection.Start = Pos + intSelectionStart
            ' GoTo runs before End is set, so with KeepTrack the end comes from Pos and Length,
            ' not from where GoTo left the selection; with KeepTrack off only the cursor moves and
            ' no word is highlighted.
            If chkAutoScroll.Checked Then WordGlobal_definst.Selection.GoTo(Microsoft.Office.Interop.Word.WdUnits.wdLine)
            If chkKeepTrack.Checked Then WordGlobal_definst.Selection.End = Pos + Length + intSelectionStart
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка отметки читаемого текста (SAPI 5)")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one combo item and stores its format at the same index; only AddItemToFmtCB calls it.
    ''' </summary>
    Private Sub AddFmts(ByRef strName As String, ByVal fmt As SpeechLib.SpeechAudioFormatType)

        Me.cbFormat.BeginUpdate()
        Me.cbFormat.Items.Add(strName)

        ' intIndex is raised after the store, so strFormat(i) holds the format of combo item i, as
        ' cbFormat_SelectedIndexChanged and btnSaveToWave_Click read it. The 36 calls in
        ' AddItemToFmtCB fill slots 0 to 35.
        strFormat(intIndex) = fmt
        intIndex += 1
        Me.cbFormat.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills cbFormat and strFormat in one fixed order: each rate from 8 to 48 kHz with 8 and 16
    ''' bits, mono before stereo. The stored AudioOutputStream setting is an index into this order,
    ''' so the default 18 is "22 kГц 16 бит Моно"; reordering these calls changes what stored
    ''' indexes mean.
    ''' </summary>
    Private Sub AddItemToFmtCB()
        ' intIndex is never reset, so this runs once per form; a second run would start at slot
        ' 36, and the slot after that lies past the array.
        AddFmts(" 8 kГц  8 бит Моно", SpeechAudioFormatType.SAFT8kHz8BitMono)
        AddFmts(" 8 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT8kHz8BitStereo)
        AddFmts(" 8 kГц 16 бит Моно", SpeechAudioFormatType.SAFT8kHz16BitMono)
        AddFmts(" 8 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT8kHz16BitStereo)
        AddFmts("11 kГц  8 бит Моно", SpeechAudioFormatType.SAFT11kHz8BitMono)
        AddFmts("11 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT11kHz8BitStereo)
        AddFmts("11 kГц 16 бит Моно", SpeechAudioFormatType.SAFT11kHz16BitMono)
        AddFmts("11 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT11kHz16BitStereo)
        AddFmts("12 kГц  8 бит Моно", SpeechAudioFormatType.SAFT12kHz8BitMono)
        AddFmts("12 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT12kHz8BitStereo)
        AddFmts("12 kГц 16 бит Моно", SpeechAudioFormatType.SAFT12kHz16BitMono)
        AddFmts("12 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT12kHz16BitStereo)
        AddFmts("16 kГц  8 бит Моно", SpeechAudioFormatType.SAFT16kHz8BitMono)
        AddFmts("16 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT16kHz8BitStereo)
        AddFmts("16 kГц 16 бит Моно", SpeechAudioFormatType.SAFT16kHz16BitMono)
        AddFmts("16 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT16kHz16BitStereo)
        AddFmts("22 kГц  8 бит Моно", SpeechAudioFormatType.SAFT22kHz8BitMono)
        AddFmts("22 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT22kHz8BitStereo)
        AddFmts("22 kГц 16 бит Моно", SpeechAudioFormatType.SAFT22kHz16BitMono)
        AddFmts("22 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT22kHz16BitStereo)
        AddFmts("24 kГц  8 бит Моно", SpeechAudioFormatType.SAFT24kHz8BitMono)
        AddFmts("24 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT24kHz8BitStereo)
        AddFmts("24 kГц 16 бит Моно", SpeechAudioFormatType.SAFT24kHz16BitMono)
        AddFmts("24 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT24kHz16BitStereo)
        AddFmts("32 kГц  8 бит Моно", SpeechAudioFormatType.SAFT32kHz8BitMono)
        AddFmts("32 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT32kHz8BitStereo)
        AddFmts("32 kГц 16 бит Моно", SpeechAudioFormatType.SAFT32kHz16BitMono)
        AddFmts("32 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT32kHz16BitStereo)
        AddFmts("44 kГц  8 бит Моно", SpeechAudioFormatType.SAFT44kHz8BitMono)
        AddFmts("44 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT44kHz8BitStereo)
        AddFmts("44 kГц 16 бит Моно", SpeechAudioFormatType.SAFT44kHz16BitMono)
        AddFmts("44 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT44kHz16BitStereo)
        AddFmts("48 kГц  8 бит Моно", SpeechAudioFormatType.SAFT48kHz8BitMono)
        AddFmts("48 kГц  8 бит Cтерео", SpeechAudioFormatType.SAFT48kHz8BitStereo)
        AddFmts("48 kГц 16 бит Моно", SpeechAudioFormatType.SAFT48kHz16BitMono)
        AddFmts("48 kГц 16 бит Cтерео", SpeechAudioFormatType.SAFT48kHz16BitStereo)
    End Sub

    ''' <summary>
    ''' Applies the chosen format to the current SAPI 5 output and saves its index;
    ''' cbOutput_SelectedIndexChanged and btnSaveToWave_Click call it too, so the format holds on
    ''' every output.
    ''' </summary>
    Private Sub cbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbFormat.SelectedIndexChanged
        Try
            ' With format changes disallowed, SAPI keeps the format set here instead of switching
            ' to the voice's preferred one when the stream is assigned again.
            Voice.AllowAudioOutputFormatChangesOnNextSet = False
            Voice.AudioOutputStream.Format.Type = strFormat(cbFormat.SelectedIndex)
            ' Assigning the stream to itself makes the voice take the new format; changing
            ' Format.Type alone does not apply it.
            Voice.AudioOutputStream = Voice.AudioOutputStream
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AudioOutputStream", CStr(cbFormat.SelectedIndex))
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка установки формата")
        End Try
    End Sub

    ''' <summary>
    ''' For SAPI 5 the device comes from the same GetAudioOutputs order that filled the combo, and
    ''' the chosen format is applied again so it holds on the new device. For SAPI 4 the index goes
    ''' to InitAudioDestMM and the engine is reset.
    ''' </summary>
    Private Sub cbOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOutput.SelectedIndexChanged
        Try
            Select Case intSAPI
                Case 4
                    ' The SAPI 4 branch passes the combo index as it stands.
                    V4.InitAudioDestMM(cbOutput.SelectedIndex)
                    V4.AudioReset()
                Case 5
                    Voice.AudioOutput = Voice.GetAudioOutputs("", "").Item(cbOutput.SelectedIndex)
                    cbFormat_SelectedIndexChanged(cbFormat, New System.EventArgs)
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AudioOutputDevice", CStr(cbOutput.SelectedIndex))
            End Select
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AudioOutputDevice", CStr(cbOutput.SelectedIndex))
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка установки устройства аудиовывода")
        End Try
    End Sub

    Private Sub chkAllowXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowXML.CheckedChanged
        'Как только задан порядок ON_OFF, всё работает
        If Not chkAllowXML.Checked Then
            ' Each branch clears one bit before it sets the other, so after this handler exactly
            ' one of SVSFIsXML and SVSFIsNotXML is set in m_speakFlags. Unlike the other option
            ' handlers this one has no blnWorking check, so the start-up check state already
            ' reaches the flags.
            m_speakFlags = m_speakFlags And (Not SpeechVoiceSpeakFlags.SVSFIsXML)
            m_speakFlags = m_speakFlags Or SpeechVoiceSpeakFlags.SVSFIsNotXML
        Else
            m_speakFlags = m_speakFlags And (Not SpeechVoiceSpeakFlags.SVSFIsNotXML)
            m_speakFlags = m_speakFlags Or SpeechVoiceSpeakFlags.SVSFIsXML
        End If

        ' Unlike the guarded handlers, this save also runs when frmPanel_Load sets the box,
        ' writing back the value just read.
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AllowXML", CStr(chkAllowXML.Checked))
    End Sub

    Private Sub chkSayPunc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSayPunc.CheckedChanged
        ' The guard skips the assignment made in frmPanel_Load, which sets this flag itself.
        If Not blnWorking Then Exit Sub

        m_speakFlags = SetOrClearFlag(chkSayPunc.CheckState, m_speakFlags, SpeechVoiceSpeakFlags.SVSFNLPSpeakPunc)
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SayPunctuation", CStr(chkSayPunc.Checked))
    End Sub

    ''' <summary>
    ''' cond takes a CheckState value. Unchecked clears the flag and anything else sets it, so
    ''' Indeterminate counts as on. Example: base 24 and flag 16 give 8 when cond is Unchecked, and
    ''' stay 24 otherwise.
    ''' </summary>
    Private Function SetOrClearFlag(ByVal cond As Integer, ByVal base As Integer, ByVal flag As Integer) As SpeechVoiceSpeakFlags
        If cond = CheckState.Unchecked Then
            SetOrClearFlag = base And (Not flag)
        Else
            SetOrClearFlag = base Or flag
        End If
    End Function

    ''' <summary>
    ''' Only rbSAPI4's event is handled, but checking either radio button changes rbSAPI4.Checked,
    ''' so this runs for both switches and tests each button in turn. It swaps the engine-specific
    ''' controls, loads the engine's slider ranges and saves UseSAPI5, which Starter_Tick reads at
    ''' the next start.
    ''' </summary>
    Private Sub rbSAPI4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSAPI4.CheckedChanged
        ' Before Starter_Tick sets blnWorking nothing is switched; Starter_Tick then checks the
        ' radio button that the stored setting asks for.
        If Not blnWorking Then Exit Sub
        If rbSAPI4.Checked Then
            'Save SAPI 4 parameters
            intSAPI = 4
            cbSAPI5.Visible = False
            cbSAPI4.Visible = True

            ' Format, wave export, XML, punctuation and sentence skip work only with SAPI 5, so
            ' they are hidden for SAPI 4.
            lblFormat.Visible = False
            cbFormat.Visible = False
            btnSaveToWave.Visible = False

            chkAllowXML.Visible = False
            chkSayPunc.Visible = False

            ' With a skin the Skip picture stays visible but shows its disabled image, and the
            ' "disabled" state turns clicks on it into panel drags.
            btnSkip.Visible = False
            If blnSkinUsed Then
                strSkipState = "disabled"
                pbxSkip.Image = System.Drawing.Image.FromFile(strSkipDisabled)
            End If
            lblSkipSent.Visible = False
            nudSkipSent.Visible = False

            ' SAPI 4 rate and volume come from the engine itself and are not saved; only the SAPI
            ' 5 values have stored settings.
            trbVolume.Minimum = V4.MinVolumeRight
            trbVolume.Maximum = V4.MaxVolumeRight
            trbVolume.TickFrequency = (trbVolume.Maximum - trbVolume.Minimum) \ 20
            trbVolume.Value = V4.VolumeRight
            trbVolume.LargeChange = (trbVolume.Maximum - trbVolume.Minimum) \ 10
            trbVolume.SmallChange = trbVolume.LargeChange
            tbxVolume.Text = V4.VolumeRight.ToString

            trbRate.Minimum = V4.MinSpeed
            'Value can't be more than 300
            trbRate.Maximum = V4.MaxSpeed
            If trbRate.Maximum > 300 Then
                trbRate.Maximum = 300
            End If
            trbRate.TickFrequency = (trbRate.Maximum - trbRate.Minimum) \ 20
            trbRate.Value = V4.Speed
            trbRate.LargeChange = (trbRate.Maximum - trbRate.Minimum) \ 10
            trbRate.SmallChange = trbRate.LargeChange \ 2
            tbxRate.Text = V4.Speed.ToString

            ' "False" makes Starter_Tick check rbSAPI4 at the next start, provided SAPI 4 is
            ' started then and has engines.
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "UseSAPI5", "False")
            Application.DoEvents()
        End If

        If rbSAPI5.Checked Then
            'Save SAPI 5 parameters
            intSAPI = 5
            cbSAPI5.Visible = True
            cbSAPI4.Visible = False

            lblFormat.Visible = True
            cbFormat.Visible = True
            btnSaveToWave.Visible = True

            chkAllowXML.Visible = True
            chkSayPunc.Visible = True

            ' The plain Skip button is shown only without a skin; with one, the picture box takes
            ' its place.
            If Not blnSkinUsed Then btnSkip.Visible = True
            If blnSkinUsed Then
                strSkipState = "ready"
                pbxSkip.Image = System.Drawing.Image.FromFile(strSkipEnabled)
            End If
            lblSkipSent.Visible = True
            nudSkipSent.Visible = True
            ' Maximum and Minimum come before Value because the slider may still carry a SAPI 4
            ' range such as 50 to 300, in which the stored SAPI 5 rate 0 would be out of range.
            trbRate.Maximum = 10
            trbRate.Minimum = -10
            trbRate.Value = CInt(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Rate", "0"))
            trbRate.TickFrequency = 1
            trbRate.LargeChange = 1
            trbRate.SmallChange = 1
            Voice.Rate = trbRate.Value
            tbxRate.Text = trbRate.Value.ToString

            ' The volume range 1 to 100 is likewise set before the stored value is assigned.
            trbVolume.Minimum = 1
            trbVolume.Maximum = 100
            trbVolume.TickFrequency = 5
            trbVolume.LargeChange = 10
            trbVolume.SmallChange = 10
            trbVolume.Value = CInt(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Volume", "100"))
            Voice.Volume = trbVolume.Value
            tbxVolume.Text = trbVolume.Value.ToString

            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "UseSAPI5", "True")
            Application.DoEvents()
        End If
        ' SetState runs for either switch so the buttons and tray menu match the new engine, for
        ' example Skip only with SAPI 5.
        SetState()
    End Sub

    ''' <summary>
    ''' Brings every button, skin picture, tray menu item and the tray tooltip in line with
    ''' blnSpeaking and blnPaused, then returns focus to Word. It does nothing during a SAPI 4
    ''' engine test or before Starter_Tick sets blnWorking; Starter_Tick calls it once that flag is
    ''' True.
    ''' </summary>
    Private Sub SetState()
        '------------SetState------------
        'Called whenever the program's state should be changed
        Try
            'Control whether button is enabled
            If blnSAPI4Resetting Or Not blnWorking Then Exit Sub
            If blnSpeaking Then
                'Disable SayAll
                mnuItms(0).Enabled = False
                btnSayAll.Enabled = False
                If blnSkinUsed Then
                    ' blnSayAll is set only by the SayAll and SaySel picture boxes, so it tells
                    ' which skin picture shows as pressed; the plain buttons and the tray menu
                    ' leave its last value in place.
                    Select Case blnSayAll
                        Case True
                            strSayAllState = "pressed"
                            pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllPressed)
                        Case False
                            strSayAllState = "disabled"
                            pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllDisabled)
                    End Select
                End If

                'If speaking, don't enable SaySel button
                mnuItms(1).Enabled = False
                btnSaySel.Enabled = False
                If blnSkinUsed Then
                    Select Case blnSayAll
                        Case True
                            strSaySelState = "disabled"
                            pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelDisabled)
                        Case False
                            strSaySelState = "pressed"
                            pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelPressed)
                    End Select
                End If


                'Skip is only available with SAPI 5
                mnuItms(2).Enabled = False
                ' Index 2 is the show-panel item, unavailable while speaking. Skip is enabled only
                ' for SAPI 5; with SAPI 4 it stays as the idle branch left it.
                If intSAPI = 5 Then
                    btnSkip.Enabled = True
                    mnuItms(3).Enabled = True
                    If blnSkinUsed Then
                        strSkipState = "ready"
                        pbxSkip.Image = System.Drawing.Image.FromFile(strSkipEnabled)
                    End If
                End If

                'Enable Pause button
                btnPause.Enabled = True
                If blnSkinUsed Then
                    strPauseState = "ready"
                    pbxPause.Image = System.Drawing.Image.FromFile(strPauseEnabled)
                End If
                mnuItms(4).Enabled = True
                btnPause.Text = "Пауза"
                mnuItms(4).Text = "Пауза"


                'If speaking, enable Stop button
                btnStop.Enabled = True
                ' Focus goes to Stop while speaking and to SayAll when idle, so a key press acts
                ' on that button.
                btnStop.Focus()
                If blnSkinUsed Then
                    strStopState = "ready"
                    pbxStop.Image = System.Drawing.Image.FromFile(strStopEnabled)
                End If
                mnuItms(5).Enabled = True
                ' DefaultItem marks Stop in the tray menu while speaking; the idle branch marks
                ' SaySel instead.
                mnuItms(5).DefaultItem = True
                '-------------------------

                btnSettings.Enabled = False
                If blnSkinUsed Then
                    strSettingsState = "disabled"
                    pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsDisabled)
                End If
                mnuItms(6).Enabled = False

                btnAbout.Enabled = False
                mnuItms(7).Enabled = False
                Notify.Text = Reflection.Assembly.GetExecutingAssembly.GetName.Name & " - Воспроизведение [Остановить]"
            Else
                'Enable SayAll button
                mnuItms(0).Enabled = True
                btnSayAll.Enabled = True
                btnSayAll.Focus()
                If blnSkinUsed Then
                    strSayAllState = "ready"
                    pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllEnabled)
                End If

                'If not speaking, enable SaySel button
                mnuItms(1).Enabled = True
                mnuItms(1).DefaultItem = True
                btnSaySel.Enabled = True
                If blnSkinUsed Then
                    strSaySelState = "ready"
                    pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelEnabled)
                End If
                mnuItms(2).Enabled = True

                'If not speaking, disble Skip button
                btnSkip.Enabled = False
                If blnSkinUsed Then
                    strSkipState = "disabled"
                    pbxSkip.Image = System.Drawing.Image.FromFile(strSkipDisabled)
                End If
                mnuItms(3).Enabled = False

                'If not speaking, disable Pause button
                btnPause.Enabled = False
                If blnSkinUsed Then
                    strPauseState = "disabled"
                    pbxPause.Image = System.Drawing.Image.FromFile(strPauseDisabled)
                End If
                mnuItms(4).Enabled = False
                btnPause.Text = "Пауза"
                mnuItms(4).Text = "Пауза"

                'If not speaking, disable Stop button
                btnStop.Enabled = False
                If blnSkinUsed Then
                    strStopState = "disabled"
                    pbxStop.Image = System.Drawing.Image.FromFile(strStopDisabled)
                End If
                mnuItms(5).Enabled = False

                '-------------------------
                btnSettings.Enabled = True
                If blnSkinUsed Then
                    strSettingsState = "ready"
                    pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsEnabled)
                End If

                mnuItms(6).Enabled = True
                btnAbout.Enabled = True
                mnuItms(7).Enabled = True

                '-------------------------
                Notify.Text = Reflection.Assembly.GetExecutingAssembly.GetName.Name & " - Останов [Воспроизвести]"
            End If
            ' The paused layout is laid over the speaking one: Skip is disabled and Pause becomes
            ' Continue, with the pressed image in skin mode, which pbxPause_MouseDown still
            ' accepts as a click to resume.
            If blnPaused Then
                btnSkip.Enabled = False
                mnuItms(3).Enabled = False
                If blnSkinUsed Then
                    strSkipState = "disabled"
                    pbxSkip.Image = System.Drawing.Image.FromFile(strSkipDisabled)
                End If
                btnPause.Text = "Прод"
                btnPause.Focus()
                mnuItms(4).Text = "Продолжить"
                If blnSkinUsed Then
                    strPauseState = "pressed"
                    pbxPause.Image = System.Drawing.Image.FromFile(strPausePressed)
                End If
                Notify.Text = Reflection.Assembly.GetExecutingAssembly.GetName.Name & " - Пауза"
            End If

            ' Each state change ends by returning focus to Word, so SetState also restores a
            ' minimized Word window.
            ActivateWord()
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка определения текущего состояния")
        End Try
    End Sub


    'Event handler Voice.StartStream

    Private Sub Voice_StartStream(ByVal StreamNum As Integer, ByVal StreamPos As Object)
        ' A new SAPI 5 stream always starts unpaused.
        blnSpeaking = True
        blnPaused = False
        SetState()
    End Sub

    'Event handler Voice.EndStream

    Private Sub Voice_EndStream(ByVal StreamNum As Integer, ByVal StreamPos As Object)
        ' blnSpeaking is cleared before the next chunk starts; because Speak is asynchronous,
        ' SetState at the end shows the idle layout until that chunk's StartStream sets speaking
        ' again.
        blnSpeaking = False

        'Если осталось больше текста для чтения, запускаем ту же процедуру,
        'которая активируется при нажатии пользователем кнопки SayAll
        If blnGoOn Then
            ' This reruns the whole SayAll path, including the read from Word. With chkFromCursor
            ' on, the next chunk starts wherever the selection stands at that moment; with it off,
            ' it starts where the previous chunk ended.
            btnSayAll_Click(btnSayAll, System.EventArgs.Empty)
        End If

        SetState()
    End Sub

    ''' <summary>
    ''' Keeps cbSAPI5 on the voice SAPI reports by matching its description text; an unknown
    ''' description leaves the selection as it is. A match at a different index raises
    ''' cbSAPI5_SelectedIndexChanged, which sets the voice and saves it.
    ''' </summary>
    Private Sub Voice_VoiceChange(ByVal StreamNum As Integer, ByVal StreamPos As Object, ByVal Token As SpeechLib.SpObjectToken)
        'Теперь при старте программы совпадение будет устанавливаться в процедуре SAPI5_Start
        Dim intI As Integer
        For intI = 0 To cbSAPI5.Items.Count - 1
            If cbSAPI5.Items.Item(intI).ToString = Token.GetDescription(0) Then
                cbSAPI5.SelectedIndex = intI
                Exit For
            End If
        Next intI
    End Sub

    ''' <summary>
    ''' Reads up to 100000 characters of the active document from the chosen start and speaks them,
    ''' leaving Word's selection collapsed at that start. A full 100000-character read sets blnGoOn,
    ''' and the end-of-stream handlers call this method again for the next part.
    ''' </summary>
    Private Sub btnSayAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSayAll.Click
        Try
            'Начинаем зачитывать
            '+++++ Start of: Hide settings! +++++
            If Me.Height > 50 Then
                ' Reading starts with the settings area closed: 34 pixels high without a skin, the
                ' control panel size from Skin.xml with one.
                If Not blnSkinUsed Then Me.Height = 34
                If blnSkinUsed Then
                    Me.Height = intControlPanelHeight
                    Me.Width = intControlPanelWidth
                End If
                rbSAPI4.Enabled = False
                rbSAPI5.Enabled = False
                cbSAPI4.Enabled = False
                cbSAPI5.Enabled = False
                cbFormat.Enabled = False
                trbRate.Enabled = False
                trbVolume.Enabled = False
                cbOutput.Enabled = False
                chkKeepTrack.Enabled = False
                chkFromCursor.Enabled = False
                chkAutoScroll.Enabled = False
                chkAllowXML.Enabled = False
                chkSayPunc.Enabled = False
                nudSkipSent.Enabled = False
                btnSaveToWave.Enabled = False
                btnToTray.Enabled = False
                btnHelp.Enabled = False
                chkBookmarks.Enabled = False
                chkAutoStart.Enabled = False
                btnAbout.Enabled = False
                Application.DoEvents()
                '----- End of: Hide settings! -----
            End If

            ' strCurDoc lets the word handlers ignore events once another document has become
            ' active.
            strCurDoc = WordGlobal_definst.ActiveDocument.FullName
            If chkFromCursor.Checked Then
                ' The cursor case is tested first, so it also decides where a continued chunk
                ' starts.
                intSelectionStart = WordGlobal_definst.Selection.Start
            ElseIf blnGoOn Then
                ' A further chunk starts where the previous one ended.
                intSelectionStart += strMainText.Length
                WordGlobal_definst.Selection.Start = intSelectionStart
            Else
                ' With reading from the cursor off, reading starts at the top of the document.
                WordGlobal_definst.Selection.Start = 0
                intSelectionStart = 0
            End If
            ' Word keeps End inside the document, so the text read is whatever lies between Start
            ' and at most 100000 characters further on.
            WordGlobal_definst.Selection.End = WordGlobal_definst.Selection.Start + 100000
            strMainText = WordGlobal_definst.Selection.Text
            ' Collapsing the selection back to its start leaves the cursor where speech begins;
            ' the word handlers move it from there.
            WordGlobal_definst.Selection.End = intSelectionStart
            Application.DoEvents()

            ' Example: a 250000-character document read from the top gives chunks at 0 and 100000
            ' of 100000 characters each, both with blnGoOn True, then 50000 characters at 200000,
            ' which clears blnGoOn and ends the chain.
            If strMainText.Length < 100000 Then
                blnGoOn = False
            Else
                blnGoOn = True
            End If

            ' Voice.Speak returns at once because m_speakFlags carries SVSFlagsAsync; the rest
            ' happens in the stream and word events.
            Select Case intSAPI
                Case 4
                    V4.Speak(strMainText)
                Case 5
                    Voice.Speak(strMainText, m_speakFlags)
            End Select
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка генерации речи")
        End Try
    End Sub

    ''' <summary>
    ''' Stops reading on the active engine and ends any chunk chain.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            blnPaused = False
            ' Clearing blnGoOn first keeps the end-of-stream handler from starting the next chunk
            ' when this stop ends the stream.
            blnGoOn = False
            Select Case intSAPI
                Case 4
                    ' For SAPI 4 the speaking flag and SetState are updated right here.
                    V4.AudioReset()

                    blnSpeaking = False
                    SetState()
                Case 5
                    ' Speaking an empty text with SVSFPurgeBeforeSpeak drops all queued text;
                    ' Resume releases a voice paused by btnPause_Click, matching blnPaused, which
                    ' is already cleared above. The stream end then reaches Voice_EndStream, which
                    ' calls SetState.
                    Voice.Speak(vbNullString, SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
                    Voice.Resume()
            End Select
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка генерации речи")
        End Try
    End Sub


    ''' <summary>
    ''' Speaks the current Word selection in one piece, with no 100000-character split, after
    ''' collapsing the selection to its start. An empty selection only returns focus to Word, after
    ''' the settings area has already been closed.
    ''' </summary>
    Private Sub btnSaySel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaySel.Click
        Try
            'Начинаем зачитывать
            '+++++ Start of: Hide settings! +++++
            If Me.Height > 50 Then
                If Not blnSkinUsed Then Me.Height = 34
                If blnSkinUsed Then
                    Me.Height = intControlPanelHeight
                    Me.Width = intControlPanelWidth
                End If
                rbSAPI4.Enabled = False
                rbSAPI5.Enabled = False
                cbSAPI4.Enabled = False
                cbSAPI5.Enabled = False
                cbFormat.Enabled = False
                trbRate.Enabled = False
                trbVolume.Enabled = False
                cbOutput.Enabled = False
                chkKeepTrack.Enabled = False
                chkFromCursor.Enabled = False
                chkAutoScroll.Enabled = False
                chkAllowXML.Enabled = False
                chkSayPunc.Enabled = False
                nudSkipSent.Enabled = False
                btnSaveToWave.Enabled = False
                btnToTray.Enabled = False
                btnHelp.Enabled = False
                chkBookmarks.Enabled = False
                chkAutoStart.Enabled = False
                btnAbout.Enabled = False
                Application.DoEvents()
                '----- End of: Hide settings! -----
            End If

            Application.DoEvents()
            ' Equal Start and End mean nothing is selected.
            If WordGlobal_definst.Selection.Start = WordGlobal_definst.Selection.End Then
                'If no selected text
                ActivateWord()
                Exit Sub
            End If

            ' strCurDoc and intSelectionStart are set before Speak so the word handlers can place
            ' each word relative to the start of the selection.
            strCurDoc = WordGlobal_definst.ActiveDocument.FullName
            strMainText = WordGlobal_definst.Selection.Text
            intSelectionStart = WordGlobal_definst.Selection.Start
            WordGlobal_definst.Selection.End = intSelectionStart
            Application.DoEvents()

            Select Case intSAPI
                Case 4
                    V4.Speak(strMainText)
                Case 5
                    Voice.Speak(strMainText, m_speakFlags)
            End Select
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка генерации речи")
        End Try
    End Sub

    ''' <summary>
    ''' "Sentence" is the only unit SAPI 5's Skip accepts; the count comes from nudSkipSent, so 2
    ''' skips two sentences ahead in the text being spoken.
    ''' </summary>
    Private Sub btnSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSkip.Click
        Try
            Dim intUnits As Integer, strUnit As String
            intUnits = System.Convert.ToInt32(nudSkipSent.Value)
            strUnit = "Sentence"
            Voice.Skip(strUnit, intUnits)
            ActivateWord()
            Application.DoEvents()
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка пропуска")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles pause and resume on the active engine; SetState then turns the Pause button into
    ''' Continue and back.
    ''' </summary>
    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click
        Select Case blnPaused
            Case False
                Select Case intSAPI
                    Case 4
                        V4.AudioPause()
                    Case 5
                        Voice.Pause()
                End Select
                blnPaused = True
                SetState()
            Case True
                Select Case intSAPI
                    Case 4
                        V4.AudioResume()
                    Case 5
                        Voice.Resume()
                End Select
                blnPaused = False
                SetState()
        End Select
    End Sub

    ''' <summary>
    ''' Writes the selected text to a wave file through SAPI 5 in the format chosen in cbFormat,
    ''' then returns Voice to the chosen device. Only selected text is exported; an empty selection
    ''' ends with a message before any dialog.
    ''' </summary>
    Private Sub btnSaveToWave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToWave.Click
        ' Stream receives the audio in place of the device until cbOutput_SelectedIndexChanged
        ' puts the device back.
        Dim Stream As New SpFileStream  'to save to .wav
        Dim fm As New frmWave
        Try
            'Check if any text is selected
            If WordGlobal_definst.Selection.Start = WordGlobal_definst.Selection.End Then
                Me.Activate()
                Me.TopMost = True
                Me.BringToFront()
                MsgBox("Ошибка сохранения в wave-файл: Нет выделенного текста" & ControlChars.NewLine & ControlChars.NewLine & "Данная команда читает в файл только выделенную часть текста", MsgBoxStyle.Critical)
                Exit Sub
            End If
            'Set Properties
            SaveSelToWav.Title = "Сохранить в wave-файл"
            SaveSelToWav.Filter = "Wave файлы (*.wav)|*.wav"
            SaveSelToWav.AddExtension = True
            SaveSelToWav.CheckFileExists = False
            SaveSelToWav.CheckPathExists = True
            SaveSelToWav.DefaultExt = "wav"
            SaveSelToWav.OverwritePrompt = True
            SaveSelToWav.InitialDirectory = WordGlobal_definst.ActiveDocument.Path
            Dim intPos As Integer = InStr(1, WordGlobal_definst.ActiveDocument.Name, ".") - 1
            ' A name with no dot gives InStr 0 and intPos -1, and a name starting with a dot gives
            ' intPos 0; both keep the full name.
            If intPos <= 0 Then
                SaveSelToWav.FileName = WordGlobal_definst.ActiveDocument.Name
            Else
                ' The suggested name is the document name up to its first dot. Example:
                ' "Report.v2.docx" gives intPos 6 and the name "Report".
                SaveSelToWav.FileName = Mid(WordGlobal_definst.ActiveDocument.Name, 1, intPos)
            End If
            ' Any result other than Cancel continues.
            If SaveSelToWav.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
            'Set File Name through DialogBox
            Dim strFileName As String = SaveSelToWav.FileName
            ' The wait cursor covers the time WaitUntilDone blocks below.
            Cursor.Current = Cursors.WaitCursor
            Select Case intSAPI
                Case 4
                    ' For SAPI 4 the user has already picked a file name, but nothing is written.
                    MsgBox("Данная функция недоступна для SAPI 4", MsgBoxStyle.Information)
                    Cursor.Current = Cursors.Default
                    Me.TopMost = True
                    Application.DoEvents()
                    Me.BringToFront()
                    ActivateWord()
                    Exit Sub
                Case 5
                    'Скрывание панели на время звучания срабатывает только в случае использования SAPI 5
                    Select Case blnHideWaving
                        ' With blnHideWaving False fm is shown and closed after the file is
                        ' written; with True the panel is hidden and blnPanelVisible records that.
                        Case False
                            fm.Show()
                        Case True
                            Me.Hide()
                            blnPanelVisible = False
                            ActivateWord()
                    End Select
                    'select output stream file and format for SAPI 5
                    Stream.Format.Type = strFormat(cbFormat.SelectedIndex)
                    ' The file takes the format chosen in cbFormat through the same strFormat
                    ' index as the device output; False opens it without format events.
                    Stream.Open(strFileName, SpeechStreamFileMode.SSFMCreateForWrite, False)

                    'perform audio to wav file here
                    Voice.AllowAudioOutputFormatChangesOnNextSet = False
                    ' Format changes were disallowed just before, so the file keeps the format set
                    ' on Stream when it becomes the output.
                    Voice.AudioOutputStream = Stream
                    Application.DoEvents()
                    Voice.Speak(WordGlobal_definst.Selection.Text, m_speakFlags)
                    ' WaitUntilDone(-1) blocks without a time limit until the whole selection has
                    ' been spoken into the file, so the stream is complete before it is closed.
                    Voice.WaitUntilDone(-1)
                    ' Running the device handler points Voice back at the chosen output and
                    ' applies its format again.
                    cbOutput_SelectedIndexChanged(cbOutput, System.EventArgs.Empty)

                    'File Stuff
                    Stream.Close()
                    Stream = Nothing
                    'Unload the form
                    fm.Close()
                    fm.Dispose()
            End Select

            Cursor.Current = Cursors.Default
            Select Case blnHideWaving
                Case False
                    ' Without hiding, the panel comes forward for the success message and focus
                    ' then returns to Word.
                    Me.Show()
                    Me.TopMost = True
                    Application.DoEvents()
                    Me.BringToFront()
                    MsgBox("Генерация аудиофайла завершена успешно", MsgBoxStyle.Information)
                    Me.TopMost = True
                    Application.DoEvents()
                    ActivateWord()
                Case True
                    'Инициализируем всплывающую подсказку
                    niInform.BalloonTipText = "Генерация аудиофайла завершена успешно" & _
                                    ControlChars.NewLine & "Кликните здесь для продолжения"
                    niInform.BalloonTipTitle = Reflection.Assembly.GetExecutingAssembly.GetName.Name
                    ' niInform carries the balloon; clicking it runs niInform_Click, which shows
                    ' the panel again.
                    niInform.Visible = True
                    'Показываем её
                    niInform.ShowBalloonTip(60000)
                    'Устанавливаем таймер на скрытие подсказки
                    tmrBaloon.Interval = CInt(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                                         "Settings", "BaloonTipTime", _
                                                         "5")) * 1000
                    ' BaloonTipTime is in seconds: the default 5 gives a 5000 ms timer, after
                    ' which tmrBaloon_Tick takes the balloon down.
                    tmrBaloon.Enabled = True
            End Select
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка сохранения в wave-файл")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the panel and shows the tray icon; the height is reset to 34 so the panel comes back
    ''' collapsed, and StartMinimized True makes Starter_Tick repeat this at the next start.
    ''' </summary>
    Private Sub btnToTray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToTray.Click
        Try
            blnHide = True
            Me.Height = 34
            Notify.Visible = True
            'show icon in the system tray
            Me.Hide()
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "StartMinimized", CStr(blnHide))
            Application.DoEvents()
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка свёртки в трей")
        End Try
    End Sub


    ''' <summary>
    ''' Closes the settings area with a shorter list than btnSettings_Click, leaving chkBookmarks,
    ''' chkAutoStart and btnAbout enabled, then opens ttsc.chm from the program folder through the
    ''' shell. A failure to open only shows a message; the program keeps running.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'Click event of the help button
        If Me.Height > 50 Then
            Me.Height = 34
            rbSAPI4.Enabled = False
            rbSAPI5.Enabled = False
            cbSAPI4.Enabled = False
            cbSAPI5.Enabled = False
            cbFormat.Enabled = False
            trbRate.Enabled = False
            trbVolume.Enabled = False
            cbOutput.Enabled = False
            chkKeepTrack.Enabled = False
            chkFromCursor.Enabled = False
            chkAutoScroll.Enabled = False
            chkAllowXML.Enabled = False
            chkSayPunc.Enabled = False
            nudSkipSent.Enabled = False
            btnSaveToWave.Enabled = False
            btnToTray.Enabled = False
            btnHelp.Enabled = False
            Application.DoEvents()
        End If

        Dim startInfo As New ProcessStartInfo(Application.StartupPath & "\" & "ttsc.chm")
        startInfo.WindowStyle = ProcessWindowStyle.Maximized
        Try
            Process.Start(startInfo)
        Catch ex As Exception
            MsgBox("Ошибка открытия справки" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, )
        End Try
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' blnShowingAbout blocks a second About and the tray clicks while the modal dialog is open;
    ''' tray items 0 to 7 are disabled for that time and SetState enables them again afterwards.
    ''' </summary>
    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        If blnShowingAbout = True Then Exit Sub
        blnShowingAbout = True
        Dim intI As Integer
        ' Index 8, the exit item, stays enabled.
        For intI = 0 To 7
            mnuItms(intI).Enabled = False
        Next intI
        'disable buttons and reenable upon closing 'About' form
        '----------------------------------
        Dim frm As New frmAbout
        frm.ShowDialog(Me)
        frm.Dispose()
        SetState()
        Me.TopMost = True
        blnShowingAbout = False

        'The flags below are set in frmAbout to tell which button was pressed,
        'so that the email/WWW browser can be launched here if needed

        If blnInet Then
            blnInet = False
            ' The settings area is toggled as a click on the settings button does before the
            ' address is opened through the shell; the mail branch below does the same.
            btnSettings_Click(Me, System.EventArgs.Empty)
            Application.DoEvents()
            Process.Start("http://www.program-site.example/ttsc/")
            Application.DoEvents()
            Exit Sub
        End If
        If blnMail Then
            blnMail = False
            btnSettings_Click(Me, System.EventArgs.Empty)
            Application.DoEvents()
            Process.Start("mailto:support@program-site.example?subject=TTSC 5.13 (05.13.05.03)")
            Application.DoEvents()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Tray menu entry that brings the panel back collapsed to 34 pixels, removes the tray icon and
    ''' saves StartMinimized as False.
    ''' </summary>
    Private Sub ShowPanel(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            blnHide = False
            'hide icon from system tray, bring form to foreground
            Notify.Visible = False
            Me.Height = 34
            Me.Show()
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "StartMinimized", CStr(blnHide))
            Application.DoEvents()
            ActivateWord()
        Catch excc As Exception
            ErrorHandler(excc, "Ошибка отображения панели")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the slider to the active engine; only the SAPI 5 rate is saved.
    ''' </summary>
    Private Sub trbRate_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbRate.Scroll
        Try
            Select Case intSAPI
                Case 4
                    ' The value goes straight to the engine, whose slider range came from MinSpeed
                    ' and the capped MaxSpeed, and the engine is reset after the change.
                    V4.Speed = trbRate.Value
                    V4.AudioReset()
                Case 5
                    Voice.Rate = trbRate.Value
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Rate", CStr(trbRate.Value))
            End Select
            tbxRate.Text = trbRate.Value.ToString
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка изменения скорости речи")
        End Try
    End Sub


    Private Sub chkAutoScroll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoScroll.CheckedChanged
        'Переключение состояния автопрокрутки
        If Not blnWorking Then Exit Sub
        ' The guard above keeps the value read in frmPanel_Load from being written back; the other
        ' option handlers use the same guard.
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AutoScroll", CStr(chkAutoScroll.Checked))
    End Sub

    ''' <summary>
    ''' Finishes the start once the form is loaded: applies a chosen skin, sends the panel to the
    ''' tray when StartMinimized was set, sets blnWorking and then checks the engine radio button,
    ''' so the guarded handlers run from there on.
    ''' </summary>
    Private Sub Starter_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Starter.Tick
        lblSplash.Text = "Запуск!"
        ' blnSkinUsed and strSkinPath were set by ListSkins in frmPanel_Load.
        If blnSkinUsed Then SkinMe()
        Application.DoEvents()

        ' Disabled first, so this start-up runs only once.
        Starter.Enabled = False
        If blnHide Then btnToTray_Click(Starter, System.EventArgs.Empty)

        ' blnWorking must be True before the radio button is checked, or rbSAPI4_CheckedChanged
        ' would return without switching, and before SetState, which also returns while it is
        ' False.
        blnWorking = True

        If blnSAPI4Present Then
            ' UseSAPI5 matters only when SAPI 4 engines were found; without them the panel always
            ' uses SAPI 5.
            Select Case CBool(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "UseSAPI5", "True"))
                Case False
                    rbSAPI4.Checked = True
                Case True
                    rbSAPI5.Checked = True
            End Select
        Else
            rbSAPI5.Checked = True
        End If

        ' The number boxes are filled from the sliders here because the Scroll handlers, which
        ' normally update them, do not run for values set in code.
        tbxVolume.Text = trbVolume.Value.ToString
        tbxRate.Text = trbRate.Value.ToString

        Application.DoEvents()
        SetState()

        Me.Enabled = True
        lblSplash.Visible = False
        lblSplash.Dispose()

        ' Opacity is the fraction saved by frmPanel_MouseDown, such as 0.7.
        Opacity = CDbl(GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Opacity", "100"))
    End Sub

    ''' <summary>
    ''' SAPI 4 gets the same value on both channels and is reset; only the SAPI 5 volume is saved.
    ''' </summary>
    Private Sub trbVolume_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbVolume.Scroll
        Try
            Select Case intSAPI
                Case 4
                    V4.VolumeLeft = trbVolume.Value
                    V4.VolumeRight = V4.VolumeLeft
                    V4.AudioReset()
                Case 5
                    Voice.Volume = trbVolume.Value
                    SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Volume", CStr(trbVolume.Value))
            End Select
            tbxVolume.Text = trbVolume.Value.ToString
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка изменения громкости речи")
        End Try
    End Sub


    Private Sub chkFromCursor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFromCursor.CheckedChanged
        If Not blnWorking Then Exit Sub
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "ReadFromCursor", CStr(chkFromCursor.Checked))
    End Sub

    Private Sub chkKeepTrack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepTrack.CheckedChanged
        If Not blnWorking Then Exit Sub
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "KeepTrack", CStr(chkKeepTrack.Checked))
    End Sub

    ''' <summary>
    ''' A left click on the tray icon starts reading the whole document, or stops reading while
    ''' speaking; other buttons are left to the icon's context menu. Nothing happens while the About
    ''' dialog is open.
    ''' </summary>
    Private Sub Notify_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Notify.MouseDown
        If blnShowingAbout Then Exit Sub
        'По щелчку на иконку в области уведомлений стартует или останавливается зачитывание текста
        If e.Button = MouseButtons.Left Then
            Select Case blnSpeaking
                Case False
                    btnSayAll_Click(btnSayAll, System.EventArgs.Empty)
                Case True
                    btnStop_Click(btnStop, System.EventArgs.Empty)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Sets the voice from the same GetVoices order that filled the combo and puts the rate slider
    ''' back on the SAPI 5 range −10 to 10; a value outside it, as left by a SAPI 4 range, becomes 0
    ''' first. There is no blnWorking guard, so the selection made in SAPI5_Start is saved too.
    ''' </summary>
    Private Sub cbSAPI5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSAPI5.SelectedIndexChanged
        Voice.Voice = Voice.GetVoices("", "").Item(cbSAPI5.SelectedIndex)
        If trbRate.Value > 10 Or trbRate.Value < -10 Then trbRate.Value = 0
        trbRate.Maximum = 10
        trbRate.Minimum = -10
        trbRate.TickFrequency = 1
        tbxRate.Text = trbRate.Value.ToString
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Voice", CStr(cbSAPI5.SelectedIndex))
    End Sub

    Private Sub nudSkipSent_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudSkipSent.ValueChanged
        If Not blnWorking Then Exit Sub
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Skip", _
                    CStr(nudSkipSent.Value))
    End Sub

    ''' <summary>
    ''' SAPI 4 word event: marks the word being spoken in Word. Events during an engine test or
    ''' while not speaking are ignored.
    ''' </summary>
    Private Sub SAPI4_WordRead(ByVal inthi As Integer, ByVal intlo As Integer, ByVal intbyteoffset As Integer)
        Try
            If blnSAPI4Resetting Or Not blnSpeaking Then Exit Sub
            If intSAPI = 5 Then
                Me.Activate()
                Me.BringToFront()
                MsgBox("Странно, не должно быть такого... Свяжитесь с автором программы!" & ControlChars.NewLine & ControlChars.NewLine & "Завершение работы программы", MsgBoxStyle.OkOnly)
                End
            End If

            'Exit if the document changed
            If strCurDoc <> WordGlobal_definst.ActiveDocument.FullName Then Exit Sub
            'mark the word as the one read
            WordGlobal_definst.Selection.Start = (V4.LastWordPosition \ 2) + intSelectionStart

            ' The start was set from half of LastWordPosition plus intSelectionStart: 70 with a
            ' start of 1200 gives 1235.
            If chkAutoScroll.CheckState = CheckState.Checked Then WordGlobal_definst.Selection.GoTo(Microsoft.Office.Interop.Word.WdUnits.wdLine)
            ' KeepTrack extends the selection one word to the right instead of using a word
            ' length.
            If chkKeepTrack.CheckState = CheckState.Checked Then WordGlobal_definst.Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdWord, 1, Microsoft.Office.Interop.Word.WdMovementType.wdExtend)
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка отметки читаемого текста (SAPI 4)")
        End Try
    End Sub

    ''' <summary>
    ''' A new SAPI 4 audio start always begins unpaused.
    ''' </summary>
    Private Sub SAPI4_Voice_Start(ByVal inthi As Integer, ByVal intlo As Integer)
        blnSpeaking = True
        blnPaused = False
        SetState()
    End Sub

    Private Sub SAPI4_Voice_Stop(ByVal inthi As Integer, ByVal intlo As Integer)
        ' A stop event while paused leaves blnSpeaking set, so the panel keeps its paused layout.
        If Not blnPaused Then blnSpeaking = False

        'Если осталось больше текста для чтения, запускаем ту же процедуру,
        'которая активируется при нажатии пользователем кнопки SayAll
        If blnGoOn Then
            ' Continues with the next chunk, as Voice_EndStream does for SAPI 5.
            btnSayAll_Click(btnSayAll, System.EventArgs.Empty)
        End If

        SetState()
    End Sub

    ''' <summary>
    ''' Saves the option and updates the add-in's LoadBehavior; the reminder appears only when
    ''' switching on and frmPanel_Load found the add-in not set to load at Word's start.
    ''' </summary>
    Private Sub chkAutoStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoStart.CheckedChanged
        If Not blnWorking Then Exit Sub
        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "AutoLoadUnload", CStr(chkAutoStart.Checked))
        SetLoadBehavior()
        If chkAutoStart.Checked Then
            Me.Activate()
            Me.BringToFront()
            If blnWordRestartRequired Then MsgBox("Функция начнёт работу при следующем запуске Word'а", MsgBoxStyle.Information)
        End If
    End Sub


    ''' <summary>
    ''' Asks for the days only when switching on. A cancelled or non-numeric answer makes CInt throw
    ''' into the empty Catch, which leaves the stored days unchanged; the Finally still refreshes
    ''' the caption, saves the option and updates LoadBehavior.
    ''' </summary>
    Private Sub chkBookmarks_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBookmarks.CheckedChanged
        If Not blnWorking Then Exit Sub
        Try
            If chkBookmarks.Checked Then
                Me.TopMost = False
                Me.Activate()
                Me.BringToFront()
                Dim intDT As Integer = 0
                intDT = CInt(InputBox("Какое число дней должно пройти с момента последнего открытия документа, чтобы информация о нём была удалена из базы данных закладок?", , GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "BookmarksDeltaTime", "30")))
                SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "BookmarksDeltaTime", intDT.ToString)
            End If
        Catch ex As Exception
        Finally
            Me.TopMost = True
            ' Example: stored days 30 give the caption " Закладки (∆T=30)".
            chkBookmarks.Text = " Закладки (∆T=" & GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "BookmarksDeltaTime", "30") & ")"
            SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "Bookmarks", CStr(chkBookmarks.Checked))
            SetLoadBehavior()
            If chkBookmarks.Checked Then
                Me.Activate()
                Me.BringToFront()
                If blnWordRestartRequired Then MsgBox("Функция начнёт работу при следующем запуске Word'а", MsgBoxStyle.Information)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The add-in key gets LoadBehavior 3 when either chkBookmarks or chkAutoStart is on, created
    ''' if it is missing, and 0 when both are off; with both off and no key nothing is written.
    ''' blnWordRestartRequired is not updated here, so the reminders keep the value found at
    ''' start-up.
    ''' </summary>
    Private Sub SetLoadBehavior()
        Try
            ' The key is opened writable, which SetValue needs.
            Dim reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Office\\Word\\Addins\\TTSCStarter.Connect", True)
            If chkBookmarks.Checked = False And chkAutoStart.Checked = False Then
                If Not reg Is Nothing Then
                    reg.SetValue("LoadBehavior", 0)
                    reg.Close()
                End If
            Else
                If reg Is Nothing Then
                    reg = Registry.CurrentUser.CreateSubKey("Software\\Microsoft\\Office\\Word\\Addins\\TTSCStarter.Connect")
                End If
                reg.SetValue("LoadBehavior", 3)
                reg.Close()
            End If
        Catch ex As Exception
            ErrorHandler(ex, "Не удалось установить параметр автозапуска надстройки")
        End Try
    End Sub

    ''' <summary>
    ''' Places every settings control at its unskinned position shifted by dX and dY; SkinMe passes
    ''' 0, 0 without a skin and the skin's offsets with one. Example: offsets 20, 10 put the format
    ''' combo at 108, 106. A new settings control needs a line here too.
    ''' </summary>
    Private Sub MoveSettings(ByVal dX As Integer, ByVal dY As Integer)
        Label1.Left = 8 + dX
        Label1.Top = 40 + dY
        lblVerticalLine.Left = 280 + dX
        lblVerticalLine.Top = 48 + dY
        Label2.Left = 288 + dX
        Label2.Top = 207 + dY
        Label4.Left = 288 + dX
        Label4.Top = 172 + dY
        lblHorizontalLine.Left = 8 + dX
        lblHorizontalLine.Top = 256 + dY
        Label3.Left = 8 + dX
        Label3.Top = 304 + dY
        grpSAPI.Left = 8 + dX
        grpSAPI.Top = 48 + dY
        cbSAPI4.Left = 88 + dX
        cbSAPI4.Top = 64 + dY
        cbSAPI5.Left = 88 + dX
        cbSAPI5.Top = 64 + dY
        lblFormat.Left = 8 + dX
        lblFormat.Top = 96 + dY
        cbFormat.Left = 88 + dX
        cbFormat.Top = 96 + dY
        lblRate.Left = 8 + dX
        lblRate.Top = 136 + dY
        trbRate.Left = 80 + dX
        trbRate.Top = 128 + dY
        tbxRate.Left = 232 + dX
        tbxRate.Top = 128 + dY
        lblVolume.Left = 8 + dX
        lblVolume.Top = 184 + dY
        trbVolume.Left = 80 + dX
        trbVolume.Top = 176 + dY
        tbxVolume.Left = 232 + dX
        tbxVolume.Top = 176 + dY
        lblOutput.Left = 8 + dX
        lblOutput.Top = 224 + dY
        cbOutput.Left = 88 + dX
        cbOutput.Top = 224 + dY
        chkKeepTrack.Left = 296 + dX
        chkKeepTrack.Top = 48 + dY
        chkFromCursor.Left = 296 + dX
        chkFromCursor.Top = 67 + dY
        chkAutoScroll.Left = 296 + dX
        chkAutoScroll.Top = 86 + dY
        chkAllowXML.Left = 296 + dX
        chkAllowXML.Top = 105 + dY
        chkSayPunc.Left = 296 + dX
        chkSayPunc.Top = 124 + dY
        lblSkipSent.Left = 293 + dX
        lblSkipSent.Top = 148 + dY
        nudSkipSent.Left = 389 + dX
        nudSkipSent.Top = 148 + dY
        chkBookmarks.Left = 296 + dX
        chkBookmarks.Top = 213 + dY
        chkAutoStart.Left = 296 + dX
        chkAutoStart.Top = 232 + dY
        btnSaveToWave.Left = 8 + dX
        btnSaveToWave.Top = 267 + dY
        btnToTray.Left = 139 + dX
        btnToTray.Top = 267 + dY
        btnHelp.Left = 270 + dX
        btnHelp.Top = 267 + dY
        btnAbout.Left = 362 + dX
        btnAbout.Top = 267 + dY
        cbSkins.Left = 296 + dX
        cbSkins.Top = 181 + dY
    End Sub

    ''' <summary>
    ''' Switches the form between the plain look and the skin selected by blnSkinUsed. Without a
    ''' skin it restores the bordered 462 by 306 form with the standard buttons; with one it reads
    ''' Skin.xml from strSkinPath, takes sizes, backgrounds, transparency colours and button images
    ''' from it and swaps the buttons for picture boxes. The form is hidden during the change and
    ''' shown at the end.
    ''' </summary>
    Private Sub SkinMe()
        Try
            Select Case blnSkinUsed
                Case False
                    Me.Hide()
                    Me.FormBorderStyle = FormBorderStyle.FixedDialog
                    MoveSettings(0, 0)
                    Me.BackgroundImage = Nothing
                    ' ConvertFromString returns an Object; Option Strict Off lets it pass as the
                    ' Color argument, here the system colour Control.
                    Me.SetFlat(FlatStyle.System, System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertFromString("Control"))
                    Application.DoEvents()

                    Me.Width = 462

                    Me.Height = 306

                    btnSayAll.Visible = True
                    btnSaySel.Visible = True
                    btnSkip.Visible = True
                    btnPause.Visible = True
                    btnStop.Visible = True
                    btnSettings.Visible = True
                    btnQuit.Visible = True

                    pbxSayAll.Visible = False
                    pbxSaySel.Visible = False
                    pbxSkip.Visible = False
                    pbxPause.Visible = False
                    pbxStop.Visible = False
                    pbxSettings.Visible = False
                    pbxQuit.Visible = False

                    Application.DoEvents()

                    Me.Show()
                Case True
                    'Код для работы шкурок
                    Me.Hide()
                    ' Without a border the window's visible shape is the skin image minus its
                    ' TransparencyKey colour.
                    Me.FormBorderStyle = FormBorderStyle.None
                    ' Image.FromFile takes no backslash under Mono.
                    strSkinPath = strSkinPath.Replace("\"c, IO.Path.DirectorySeparatorChar)

                    ' The schema from the program folder is read first, so the Settings, Forms and
                    ' Buttons tables and their columns exist with its types before Skin.xml is
                    ' loaded into them.
                    Dim ds As New DataSet
                    ds.Clear()
                    ds.ReadXmlSchema(Application.StartupPath & "\SkinSchema.xsd")
                    Dim xrsSkin As New System.Xml.XmlReaderSettings
                    xrsSkin.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                    xrsSkin.XmlResolver = Nothing
                    ' The reader refuses DTDs and resolves no external resources; Using closes it
                    ' once ReadXml has the data.
                    Using xrSkin As System.Xml.XmlReader = System.Xml.XmlReader.Create(strSkinPath & "Skin.xml", xrsSkin)
                        ds.ReadXml(xrSkin)
                    End Using

                    ds.AcceptChanges()

                    Dim dr As DataRow, strTmp As String

                    'Get Settings panel relative location
                    For Each dr In ds.Tables("Settings").Rows()
                        ' When the Settings table has several rows, the last one wins.
                        intSettingsDeltaX = CInt(dr("SettingsDeltaX"))
                        intSettingsDeltaY = CInt(dr("SettingsDeltaY"))
                    Next

                    'Get control panel location and size

                    For Each dr In ds.Tables("Forms").Rows()
                        ' Only rows named ControlPanel and Everything are used: the first sizes
                        ' the collapsed panel, the second the panel with settings.
                        strTmp = CStr(dr("FormName"))
                        If strTmp = "ControlPanel" Then
                            intControlPanelWidth = CInt(dr("FormWidth"))
                            intControlPanelHeight = CInt(dr("FormHeight"))
                            imgControlPanel = System.Drawing.Image.FromFile(strSkinPath & CStr(dr("FormBackground")))
                            ' The transparency colour is given by name in Skin.xml and converted
                            ' like any colour string, for example "Magenta".
                            colControlPanel = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertFromString(CStr(dr("FormTransparencyKey")))
                        ElseIf strTmp = "Everything" Then
                            intWholePanelWidth = CInt(dr("FormWidth"))
                            intWholePanelHeight = CInt(dr("FormHeight"))
                            imgWholePanel = System.Drawing.Image.FromFile(strSkinPath & CStr(dr("FormBackground")))
                            colWholePanel = System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertFromString(CStr(dr("FormTransparencyKey")))
                        End If
                    Next

                    'Основной код шкурки
                    For Each dr In ds.Tables("Buttons").Rows()
                        ' Buttons are matched by ButtonName; unknown names are skipped, and a
                        ' button without a row keeps the paths it had. Every path is the skin
                        ' folder plus the file name from the row.
                        strTmp = CStr(dr("ButtonName"))
                        Select Case strTmp
                            Case "SayAll"
                                strSayAllEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strSayAllHover = strSkinPath & CStr(dr("ButtonHover"))
                                strSayAllPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strSayAllDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllEnabled)
                                pbxSayAll.Left = CInt(dr("ButtonLeft"))
                                pbxSayAll.Top = CInt(dr("ButtonTop"))
                                pbxSayAll.Width = CInt(dr("ButtonWidth"))
                                pbxSayAll.Height = CInt(dr("ButtonHeight"))
                            Case "SaySel"
                                strSaySelEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strSaySelHover = strSkinPath & CStr(dr("ButtonHover"))
                                strSaySelPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strSaySelDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelEnabled)
                                pbxSaySel.Left = CInt(dr("ButtonLeft"))
                                pbxSaySel.Top = CInt(dr("ButtonTop"))
                                pbxSaySel.Width = CInt(dr("ButtonWidth"))
                                pbxSaySel.Height = CInt(dr("ButtonHeight"))
                            Case "Skip"
                                strSkipEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strSkipHover = strSkinPath & CStr(dr("ButtonHover"))
                                strSkipPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strSkipDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxSkip.Image = System.Drawing.Image.FromFile(strSkipEnabled)
                                pbxSkip.Left = CInt(dr("ButtonLeft"))
                                pbxSkip.Top = CInt(dr("ButtonTop"))
                                pbxSkip.Width = CInt(dr("ButtonWidth"))
                                pbxSkip.Height = CInt(dr("ButtonHeight"))
                            Case "Pause"
                                strPauseEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strPauseHover = strSkinPath & CStr(dr("ButtonHover"))
                                strPausePressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strPauseDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxPause.Image = System.Drawing.Image.FromFile(strPauseEnabled)
                                pbxPause.Left = CInt(dr("ButtonLeft"))
                                pbxPause.Top = CInt(dr("ButtonTop"))
                                pbxPause.Width = CInt(dr("ButtonWidth"))
                                pbxPause.Height = CInt(dr("ButtonHeight"))
                            Case "Stop"
                                strStopEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strStopHover = strSkinPath & CStr(dr("ButtonHover"))
                                strStopPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strStopDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxStop.Image = System.Drawing.Image.FromFile(strStopEnabled)
                                pbxStop.Left = CInt(dr("ButtonLeft"))
                                pbxStop.Top = CInt(dr("ButtonTop"))
                                pbxStop.Width = CInt(dr("ButtonWidth"))
                                pbxStop.Height = CInt(dr("ButtonHeight"))
                            Case "Quit"
                                strQuitEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strQuitHover = strSkinPath & CStr(dr("ButtonHover"))
                                strQuitPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strQuitDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                pbxQuit.Image = System.Drawing.Image.FromFile(strQuitEnabled)
                                pbxQuit.Left = CInt(dr("ButtonLeft"))
                                pbxQuit.Top = CInt(dr("ButtonTop"))
                                pbxQuit.Width = CInt(dr("ButtonWidth"))
                                pbxQuit.Height = CInt(dr("ButtonHeight"))
                            Case "Settings"
                                strSettingsEnabled = strSkinPath & CStr(dr("ButtonEnabled"))
                                strSettingsHover = strSkinPath & CStr(dr("ButtonHover"))
                                strSettingsPressed = strSkinPath & CStr(dr("ButtonPressed"))
                                strSettingsDisabled = strSkinPath & CStr(dr("ButtonDisabled"))
                                ' The Settings picture shows pressed while the settings area is
                                ' open; cbSkins_SelectedIndexChanged sets blnShowingSettings True
                                ' before calling here.
                                Select Case blnShowingSettings
                                    Case False
                                        pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsEnabled)
                                        strSettingsState = "ready"
                                    Case True
                                        pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsPressed)
                                        strSettingsState = "pressed"
                                End Select

                                pbxSettings.Left = CInt(dr("ButtonLeft"))
                                pbxSettings.Top = CInt(dr("ButtonTop"))
                                pbxSettings.Width = CInt(dr("ButtonWidth"))
                                pbxSettings.Height = CInt(dr("ButtonHeight"))
                        End Select
                    Next

                    ' The settings controls move by the skin's offsets once all rows are read.
                    MoveSettings(intSettingsDeltaX, intSettingsDeltaY)

                    'Кнопки скрыты в скиновом режиме, так как не соотвествуют шкурке
                    btnSayAll.Visible = False
                    btnSaySel.Visible = False
                    btnSkip.Visible = False
                    btnPause.Visible = False
                    btnStop.Visible = False
                    btnSettings.Visible = False
                    btnQuit.Visible = False

                    'Кнопки-картинки видимы в скиновом режиме, так как выполняют их функции
                    pbxSayAll.Visible = True
                    pbxSaySel.Visible = True
                    pbxSkip.Visible = True
                    pbxPause.Visible = True
                    pbxStop.Visible = True
                    pbxSettings.Visible = True
                    pbxQuit.Visible = True

                    Me.SetFlat(FlatStyle.Standard, System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).ConvertFromString("Transparent"))

                    'Здесь задаём - отображать только панель контролов or whole thing
                    Select Case blnShowingSettings
                        ' Size, background and transparency colour follow blnShowingSettings, and
                        ' the settings controls are enabled only with the whole panel.
                        Case False
                            Me.Width = intControlPanelWidth
                            Me.Height = intControlPanelHeight
                            Me.BackgroundImage = imgControlPanel
                            Me.TransparencyKey = colControlPanel
                            rbSAPI4.Enabled = False
                            rbSAPI5.Enabled = False
                            cbSAPI4.Enabled = False
                            cbSAPI5.Enabled = False
                            cbFormat.Enabled = False
                            trbRate.Enabled = False
                            trbVolume.Enabled = False
                            cbOutput.Enabled = False
                            chkKeepTrack.Enabled = False
                            chkFromCursor.Enabled = False
                            chkAutoScroll.Enabled = False
                            chkAllowXML.Enabled = False
                            chkSayPunc.Enabled = False
                            nudSkipSent.Enabled = False
                            btnSaveToWave.Enabled = False
                            btnToTray.Enabled = False
                            btnHelp.Enabled = False
                            chkBookmarks.Enabled = False
                            chkAutoStart.Enabled = False
                            btnAbout.Enabled = False
                        Case True
                            Me.Width = intWholePanelWidth
                            Me.Height = intWholePanelHeight
                            Me.BackgroundImage = imgWholePanel
                            Me.TransparencyKey = colWholePanel
                            rbSAPI4.Enabled = True
                            rbSAPI5.Enabled = True
                            cbSAPI4.Enabled = True
                            cbSAPI5.Enabled = True
                            cbFormat.Enabled = True
                            trbRate.Enabled = True
                            trbVolume.Enabled = True
                            cbOutput.Enabled = True
                            chkKeepTrack.Enabled = True
                            chkFromCursor.Enabled = True
                            chkAutoScroll.Enabled = True
                            chkAllowXML.Enabled = True
                            chkSayPunc.Enabled = True
                            nudSkipSent.Enabled = True
                            btnSaveToWave.Enabled = True
                            btnToTray.Enabled = True
                            btnHelp.Enabled = True
                            chkBookmarks.Enabled = True
                            chkAutoStart.Enabled = True
                            btnAbout.Enabled = True
                    End Select

                    Application.DoEvents()
                    ' Shown again only after all images and sizes are set.
                    Me.Show()
            End Select
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка применения шкурки")
        End Try
    End Sub


    ''' <summary>
    ''' Hover images change only in the "ready" state, so disabled and pressed images stay; the
    ''' other picture boxes follow the same rule except Quit, which has no state.
    ''' </summary>
    Private Sub pbxSayAll_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSayAll.MouseLeave
        If strSayAllState <> "ready" Then Exit Sub
        pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllEnabled)
    End Sub

    Private Sub pbxQuit_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxQuit.MouseLeave
        pbxQuit.Image = System.Drawing.Image.FromFile(strQuitEnabled)
    End Sub

    ''' <summary>
    ''' The Quit picture ends the program on release, like btnQuit_Click, after its MouseDown showed
    ''' the pressed image.
    ''' </summary>
    Private Sub pbxQuit_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxQuit.MouseUp
        Try
        Finally
            Notify.Visible = False
            Application.DoEvents()
            End
        End Try
    End Sub

    Private Sub pbxQuit_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxQuit.MouseEnter
        pbxQuit.Image = Image.FromFile(strQuitHover)
    End Sub

    Private Sub pbxSayAll_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSayAll.MouseEnter
        If strSayAllState <> "ready" Then Exit Sub
        pbxSayAll.Image = System.Drawing.Image.FromFile(strSayAllHover)
    End Sub

    Private Sub pbxQuit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxQuit.MouseDown
        pbxQuit.Image = Image.FromFile(strQuitPressed)
    End Sub

    Private Sub pbxSettings_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSettings.MouseLeave
        If strSettingsState <> "ready" Then Exit Sub
        pbxSettings.Image = Image.FromFile(strSettingsEnabled)
    End Sub

    Private Sub pbxSettings_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSettings.MouseEnter
        If strSettingsState <> "ready" Then Exit Sub
        pbxSettings.Image = Image.FromFile(strSettingsHover)
    End Sub

    Private Sub pbxSaySel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSaySel.MouseEnter
        If strSaySelState <> "ready" Then Exit Sub
        pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelHover)
    End Sub

    Private Sub pbxSaySel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSaySel.MouseLeave
        If strSaySelState <> "ready" Then Exit Sub
        pbxSaySel.Image = System.Drawing.Image.FromFile(strSaySelEnabled)
    End Sub

    Private Sub pbxSkip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSkip.MouseEnter
        If strSkipState <> "ready" Then Exit Sub
        pbxSkip.Image = Image.FromFile(strSkipHover)
    End Sub

    Private Sub pbxSkip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxSkip.MouseLeave
        If strSkipState <> "ready" Then Exit Sub
        pbxSkip.Image = Image.FromFile(strSkipEnabled)
    End Sub

    Private Sub pbxPause_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxPause.MouseEnter
        If strPauseState <> "ready" Then Exit Sub
        pbxPause.Image = Image.FromFile(strPauseHover)
    End Sub

    Private Sub pbxPause_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxPause.MouseLeave
        If strPauseState <> "ready" Then Exit Sub
        pbxPause.Image = Image.FromFile(strPauseEnabled)
    End Sub

    Private Sub pbxStop_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxStop.MouseEnter
        If strStopState <> "ready" Then Exit Sub
        pbxStop.Image = Image.FromFile(strStopHover)
    End Sub

    Private Sub pbxStop_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxStop.MouseLeave
        If strStopState <> "ready" Then Exit Sub
        pbxStop.Image = Image.FromFile(strStopEnabled)
    End Sub

    ''' <summary>
    ''' A disabled or pressed picture passes the click to frmPanel_MouseDown, so the panel can be
    ''' dragged there. Any mouse button on a "ready" picture starts reading.
    ''' </summary>
    Private Sub pbxSayAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSayAll.MouseDown
        If strSayAllState = "disabled" Or strSayAllState = "pressed" Then
            frmPanel_MouseDown(pbxSayAll, e)
            Exit Sub
        End If
        If strSayAllState <> "ready" Then Exit Sub
        ' blnSayAll records SayAll as the active reading for SetState's pressed image, and
        ' blnShowingSettings is cleared because btnSayAll_Click collapses the panel.
        blnSayAll = True
        blnShowingSettings = False
        btnSayAll_Click(pbxSayAll, System.EventArgs.Empty)
    End Sub

    Private Sub pbxSaySel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSaySel.MouseDown
        If strSaySelState = "disabled" Or strSaySelState = "pressed" Then
            frmPanel_MouseDown(pbxSaySel, e)
            Exit Sub
        End If
        If strSaySelState <> "ready" Then Exit Sub
        blnSayAll = False
        blnShowingSettings = False
        btnSaySel_Click(pbxSaySel, System.EventArgs.Empty)
    End Sub

    Private Sub pbxSkip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSkip.MouseDown
        If strSkipState = "disabled" Then
            frmPanel_MouseDown(pbxSkip, e)
            Exit Sub
        End If
        If strSkipState <> "ready" Then Exit Sub
        ' The pressed image is painted before the skip runs; the state stays "ready", so
        ' MouseLeave restores the normal image.
        pbxSkip.Image = Image.FromFile(strSkipPressed)
        Application.DoEvents()
        btnSkip_Click(pbxSkip, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Only "disabled" is filtered, so both "ready" and the paused "pressed" state reach
    ''' btnPause_Click, which pauses or resumes.
    ''' </summary>
    Private Sub pbxPause_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxPause.MouseDown
        If strPauseState = "disabled" Then
            frmPanel_MouseDown(pbxPause, e)
            Exit Sub
        End If
        If strPauseState = "disabled" Then Exit Sub
        btnPause_Click(pbxPause, System.EventArgs.Empty)
    End Sub

    Private Sub pbxStop_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxStop.MouseDown
        If strStopState = "disabled" Then
            frmPanel_MouseDown(pbxStop, e)
            Exit Sub
        End If
        If strStopState <> "ready" Then Exit Sub
        btnStop_Click(pbxStop, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Applies one flat style and back colour to the settings check boxes, radio group and buttons:
    ''' FlatStyle.System on the Control colour without a skin, FlatStyle.Standard on Transparent
    ''' with one so the skin background shows through.
    ''' </summary>
    Private Sub SetFlat(ByVal fs As System.Windows.Forms.FlatStyle, ByVal cl As System.Drawing.Color)
        chkKeepTrack.BackColor = cl
        chkKeepTrack.FlatStyle = fs
        chkFromCursor.BackColor = cl
        chkFromCursor.FlatStyle = fs
        chkAutoScroll.BackColor = cl
        chkAutoScroll.FlatStyle = fs
        chkAllowXML.BackColor = cl
        chkAllowXML.FlatStyle = fs
        chkSayPunc.BackColor = cl
        chkSayPunc.FlatStyle = fs
        chkBookmarks.BackColor = cl
        chkBookmarks.FlatStyle = fs
        chkAutoStart.BackColor = cl
        chkAutoStart.FlatStyle = fs
        grpSAPI.FlatStyle = fs
        grpSAPI.BackColor = cl
        rbSAPI4.BackColor = cl
        rbSAPI5.BackColor = cl
        btnSaveToWave.FlatStyle = fs
        btnSaveToWave.BackColor = cl
        btnToTray.FlatStyle = fs
        btnToTray.BackColor = cl
        btnHelp.FlatStyle = fs
        btnHelp.BackColor = cl
        btnAbout.FlatStyle = fs
        btnAbout.BackColor = cl
    End Sub

    ''' <summary>
    ''' Toggles the skinned form between the whole panel and the control panel. A "pressed" picture
    ''' is not filtered: it marks the open settings, and a click on it closes them.
    ''' </summary>
    Private Sub pbxSettings_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbxSettings.MouseDown
        'Processing of the Settings button click
        If strSettingsState = "disabled" Then
            frmPanel_MouseDown(pbxSettings, e)
            Exit Sub
        End If
        ' Hidden while size and background change and shown again at the end.
        Me.Hide()
        Select Case blnShowingSettings
            Case False
                Me.Width = intWholePanelWidth
                Me.Height = intWholePanelHeight
                Me.BackgroundImage = imgWholePanel
                Me.TransparencyKey = colWholePanel
                pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsPressed)
                strSettingsState = "pressed"
                blnShowingSettings = True
                rbSAPI4.Enabled = True
                rbSAPI5.Enabled = True
                cbSAPI4.Enabled = True
                cbSAPI5.Enabled = True
                cbFormat.Enabled = True
                trbRate.Enabled = True
                trbVolume.Enabled = True
                cbOutput.Enabled = True
                chkKeepTrack.Enabled = True
                chkFromCursor.Enabled = True
                chkAutoScroll.Enabled = True
                chkAllowXML.Enabled = True
                chkSayPunc.Enabled = True
                nudSkipSent.Enabled = True
                btnSaveToWave.Enabled = True
                btnToTray.Enabled = True
                btnHelp.Enabled = True
                chkBookmarks.Enabled = True
                chkAutoStart.Enabled = True
                btnAbout.Enabled = True
            Case True
                Me.Width = intControlPanelWidth
                Me.Height = intControlPanelHeight
                Me.BackgroundImage = imgControlPanel
                Me.TransparencyKey = colControlPanel
                pbxSettings.Image = System.Drawing.Image.FromFile(strSettingsEnabled)
                strSettingsState = "ready"
                blnShowingSettings = False
                rbSAPI4.Enabled = False
                rbSAPI5.Enabled = False
                cbSAPI4.Enabled = False
                cbSAPI5.Enabled = False
                cbFormat.Enabled = False
                trbRate.Enabled = False
                trbVolume.Enabled = False
                cbOutput.Enabled = False
                chkKeepTrack.Enabled = False
                chkFromCursor.Enabled = False
                chkAutoScroll.Enabled = False
                chkAllowXML.Enabled = False
                chkSayPunc.Enabled = False
                nudSkipSent.Enabled = False
                btnSaveToWave.Enabled = False
                btnToTray.Enabled = False
                btnHelp.Enabled = False
                chkBookmarks.Enabled = False
                chkAutoStart.Enabled = False
                btnAbout.Enabled = False
        End Select
        Me.Show()
    End Sub


    ''' <summary>
    ''' Fills cbSkins with "Без шкурки" at index 0 and the name of every subfolder of Skins, then
    ''' selects the stored SkinName. A stored name with no folder leaves index 0 and no skin; a
    ''' missing Skins folder makes GetDirectories throw and disables the combo. Starter_Tick applies
    ''' the result through SkinMe.
    ''' </summary>
    Private Sub ListSkins()
        Dim strItem As String, strItems() As String, intK As Integer, strSkinName As String, strCustomSkinsDir As String
        Try
            blnSkinUsed = False
            cbSkins.Items.Add("Без шкурки")
            ' Setting SelectedIndex raises cbSkins_SelectedIndexChanged, which returns because
            ' blnWorking is still False.
            cbSkins.SelectedIndex = 0
            strCustomSkinsDir = Application.StartupPath & "\Skins\"
            ' Mono hands back folder names in its own separator's terms.
            strCustomSkinsDir = strCustomSkinsDir.Replace("\"c, IO.Path.DirectorySeparatorChar)
            strItems = System.IO.Directory.GetDirectories(strCustomSkinsDir)
            For Each strItem In strItems
                ' Mid cuts the folder prefix off each path: with a Skins path of 30 characters the
                ' item is the text from character 31 on, the bare folder name.
                cbSkins.Items.Add(Mid(strItem, Len(strCustomSkinsDir) + 1))
            Next
            strSkinName = GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SkinName", "Без шкурки")
            If strSkinName = cbSkins.Items(0).ToString Then
                blnSkinUsed = False
            Else
                For intK = 1 To (cbSkins.Items.Count - 1)
                    If cbSkins.Items(intK).ToString = strSkinName Then
                        ' The start-up skin path is built here; cbSkins_SelectedIndexChanged
                        ' builds it for a later choice.
                        strSkinPath = strCustomSkinsDir & strSkinName & "\"
                        blnSkinUsed = True
                        cbSkins.SelectedIndex = intK
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            blnSkinUsed = False
            cbSkins.Enabled = False
        Finally
            ' With only the no-skin item there is nothing to choose, so the combo is disabled.
            If cbSkins.Items.Count = 1 Then cbSkins.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Applies a skin chosen by the user and saves its name. blnShowingSettings is set first
    ''' because the user is in the settings area, so the new look opens with the whole panel.
    ''' </summary>
    Private Sub cbSkins_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSkins.SelectedIndexChanged
        Try
            If Not blnWorking Then Exit Sub
            blnShowingSettings = True
            If cbSkins.SelectedIndex = 0 Then
                blnSkinUsed = False
                SkinMe()
                SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SkinName", cbSkins.SelectedItem.ToString)
            Else
                blnSkinUsed = True
                ' The path ends with a separator so SkinMe can append file names; SkinMe replaces
                ' the backslashes for the platform.
                strSkinPath = Application.StartupPath & "\Skins\" & cbSkins.SelectedItem.ToString & "\"
                SkinMe()
                SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "SkinName", cbSkins.SelectedItem.ToString)
                ' With a skin SetState draws each picture in its current state; the plain buttons
                ' need no such step.
                SetState()
            End If
        Catch ex As Exception
            ErrorHandler(ex, "Ошибка выбора шкурки")
        End Try
    End Sub

    ''' <summary>
    ''' A right click asks whether ActivateWord should maximize a minimized Word; Cancel keeps the
    ''' old value. Any other button only saves the current value, and a left click then reaches
    ''' btnToTray_Click.
    ''' </summary>
    Private Sub btnToTray_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnToTray.MouseDown
        Select Case e.Button
            Case MouseButtons.Right
                Select Case MsgBox("Максимизировать окно Word при его вызове из свёрнутого состояния (текущее значение: " & blnMaximize.ToString & ")?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                    Case MsgBoxResult.Yes
                        blnMaximize = True
                    Case MsgBoxResult.No
                        blnMaximize = False
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
        End Select

        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "MaximizeWord", CStr(blnMaximize))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A right click on the format label sets whether SAPI 4 is started; it takes effect only at
    ''' the next start, since SAPI4_Start runs from frmPanel_Load.
    ''' </summary>
    Private Sub lblFormat_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblFormat.MouseDown
        Select Case e.Button
            Case MouseButtons.Right
                Select Case MsgBox("Использовать SAPI 4 (текущее значение: " & blnUseSAPI4.ToString & ")?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                    Case MsgBoxResult.Yes
                        blnUseSAPI4 = True
                    Case MsgBoxResult.No
                        blnUseSAPI4 = False
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
        End Select

        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "UseSAPI4", CStr(blnUseSAPI4))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Yes also asks for the balloon time in seconds, kept only for 1 to 60: 10 is saved and later
    ''' gives a 10000 ms timer, while 90 or a non-number shows a warning. Only Cancel leaves without
    ''' saving HideWaving.
    ''' </summary>
    Private Sub btnSaveToWave_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSaveToWave.MouseDown
        'Настройка скрытия панели и времени показа подсказки по окончании генерации
        Select Case e.Button
            Case MouseButtons.Right
                Dim strTime As String, intTime As Integer
                Select Case MsgBox("Скрывать панель программы на время генерации аудиофайла (текущее значение: " & blnHideWaving.ToString & ")?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question)
                    Case MsgBoxResult.Yes
                        Me.TopMost = False
                        Me.Activate()
                        Me.BringToFront()
                        blnHideWaving = True
                        strTime = GetSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                             "Settings", _
                                             "BaloonTipTime", _
                                             "5")
                        strTime = InputBox("На сколько секунд выдавать всплывающее уведомление? [1..60]", , strTime)
                        Me.TopMost = True
                        ' An empty answer keeps the stored time but still saves HideWaving below.
                        If strTime = "" Then Exit Select
                        Try
                            If CInt(strTime) < 1 Or CInt(strTime) > 60 Then
                                MsgBox("Недопустимое значение" & ControlChars.NewLine & ControlChars.NewLine & _
                                            "Время задержки не изменено", _
                                       MsgBoxStyle.Exclamation)
                                Exit Select
                            Else
                                SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, _
                                                "Settings", _
                                                "BaloonTipTime", _
                                                strTime)
                            End If
                        Catch ex As Exception
                            MsgBox("Недопустимое значение" & ControlChars.NewLine & ControlChars.NewLine & _
                                        "Время задержки не изменено", _
                                   MsgBoxStyle.Exclamation)
                        End Try
                        Application.DoEvents()
                    Case MsgBoxResult.No
                        blnHideWaving = False
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
        End Select

        SaveSetting(Reflection.Assembly.GetExecutingAssembly.GetName.Name, "Settings", "HideWaving", CStr(blnHideWaving))
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Clicking the balloon or its icon ends the export notice: the timer stops, the icon goes and
    ''' the panel returns.
    ''' </summary>
    Private Sub niInform_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles niInform.Click
        tmrBaloon.Enabled = False
        niInform.Visible = False
        blnPanelVisible = True
        Me.Show()
        ActivateWord()
    End Sub

    ''' <summary>
    ''' Takes the balloon down when the timer runs out. If the panel is still hidden, the icon comes
    ''' back with a tooltip only, as the way to bring the panel back through niInform_Click.
    ''' </summary>
    Private Sub tmrBaloon_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBaloon.Tick
        tmrBaloon.Enabled = False
        niInform.Visible = False
        If Not blnPanelVisible Then
            niInform.Text = "Генерация аудиофайла завершена успешно"
            niInform.Visible = True
        End If
    End Sub
End Class
