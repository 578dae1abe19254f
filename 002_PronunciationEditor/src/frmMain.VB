Option Strict On
Option Explicit On 
Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
    Dim ds As New DataSet("Words")
	Dim WithEvents Voice As SpeechLib.SpVoice
    Dim Token As SpeechLib.SpObjectToken
    Dim TestVoice As SpeechLib.SpVoice = New SpeechLib.SpVoiceClass
    Dim objPhoneConverter As SpeechLib.SpPhoneConverter = _
         New SpeechLib.SpPhoneConverterClass
    Dim Lex As SpeechLib.SpLexicon = New SpeechLib.SpLexiconClass
    Dim intTypeCB(5) As SpeechLib.SpeechPartOfSpeech
    Dim blnATT As Boolean = False
    Dim blnAnna As Boolean = False

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmMain
    Private Shared m_InitializingDefInstance As Boolean

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmMain
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmMain()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmMain)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region
	
	Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Hide()
        Try
            Voice = New SpeechLib.SpVoice
            Token = Voice.Voice
            If InStr(LCase(Token.GetDescription(0)), "microsoft") = 0 And InStr(Token.GetDescription(0), "ATT") = 0 Then
                Me.Show()
                Application.DoEvents()
                MsgBox("The default TTS engine is " & Token.GetDescription(0) & vbNewLine & vbNewLine & "Only Microsoft or AT&T TTS engines are supported by this program" & vbNewLine & vbNewLine & "To use this program please go to 'Control panel' -> 'Speech' and change the default TTS engine to one of the Microsofts' or AT&Ts'" & vbNewLine & vbNewLine & "Shutting down", MsgBoxStyle.Critical)
                End
            End If

            If InStr(Token.GetDescription(0), "ATT") = 1 Then blnATT = True
            If InStr(LCase(Token.GetDescription(0)), "anna") <> 0 And InStr(LCase(Token.GetDescription(0)), "microsoft") <> 0 Then blnAnna = True
            intTypeCB(0) = SpeechLib.SpeechPartOfSpeech.SPPS_Unknown
            intTypeCB(1) = SpeechLib.SpeechPartOfSpeech.SPPS_Function
            intTypeCB(2) = SpeechLib.SpeechPartOfSpeech.SPPS_Interjection
            intTypeCB(3) = SpeechLib.SpeechPartOfSpeech.SPPS_Modifier
            intTypeCB(4) = SpeechLib.SpeechPartOfSpeech.SPPS_Noun
            intTypeCB(5) = SpeechLib.SpeechPartOfSpeech.SPPS_Verb
            TypeCB.SelectedIndex = 0

            ds.Clear()
            ds.ReadXmlSchema(Application.StartupPath + "\Words.xsd")
            ds.ReadXml(Application.StartupPath + "\Words.xml")
            ds.AcceptChanges()
            tbxSpelling.DataBindings.Clear()
            tbxSpelling.DataBindings.Add("Text", ds, "EditedWords.WordSpelling")
            tbxPhonemes.DataBindings.Clear()
            tbxPhonemes.DataBindings.Add("Text", ds, "EditedWords.WordPhonemes")
            tbxType.DataBindings.Clear()
            tbxType.DataBindings.Add("Text", ds, "EditedWords.WordType")
            tbxLang.DataBindings.Clear()
            tbxLang.DataBindings.Add("Text", ds, "EditedWords.WordLanguage")
            UpdateView()

            Me.Show()
            Status.Text = " Ready for work"
        Catch
            Me.Show()
            Application.DoEvents()
            Beep()
            MsgBox(Err.Description)
            End
        End Try
    End Sub

    Private Sub ExitBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        End
    End Sub

    Private Sub SpeakItBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SpeakItBtn.Click
        Try
            objPhoneConverter.LanguageId = CInt(tbxLangCode.Text)
            txtText.Text = ""
            txtText2.Text = ""
            If TextField.Text <> "" Then
                Status.Text = " Converting..."
                Voice.Speak(TextField.Text, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
            Else
                Beep()
                Status.Text = " Nothing to convert"
            End If
            TextField.Focus()
        Catch
            Beep()
            Status.Text = Err.Description
        End Try
    End Sub

    Private Sub Voice_Phoneme(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal Duration As Integer, ByVal NextPhoneId As Short, ByVal Feature As SpeechLib.SpeechVisemeFeature, ByVal CurrentPhoneId As Short) Handles Voice.Phoneme
        txtText.Text = txtText.Text & " " & objPhoneConverter.IdToPhone(CurrentPhoneId)
        If Feature = SpeechLib.SpeechVisemeFeature.SVF_Emphasis Then
            txtText.Text = txtText.Text & " 2 "
        End If
        If Feature = SpeechLib.SpeechVisemeFeature.SVF_Stressed Then
            txtText.Text = txtText.Text & " 1 "
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            If TextField.Text = "" Then
                Beep()
                Status.Text = " Nothing to add"
            Else
                Dim dt As DataTable
                Dim dr As DataRow
                For Each dt In ds.Tables
                    For Each dr In dt.Rows
                        If dr.Item("WordSpelling").ToString = TextField.Text Then
                            Beep()
                            Status.Text = " This word is already present in database"
                            Exit Sub
                        End If
                    Next
                Next

                Lex.AddPronunciation(TextField.Text, CInt(tbxLangCode.Text), intTypeCB(TypeCB.SelectedIndex), txtText.Text)
                ds.Tables("EditedWords").Rows.Add(TextField.Text, txtText.Text, CInt(tbxLangCode.Text), intTypeCB(TypeCB.SelectedIndex))
                ds.AcceptChanges()
                UpdateView()
                Save()
                Status.Text = " Word was added to lexicon and database"
                Voice = New SpeechLib.SpVoice
            End If
        Catch
            Beep()
            Status.Text = Err.Description
        End Try
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        Dim strQuote As String = ChrW(34)
        Try
            If txtText.Text <> "" Then
                TestVoice.Speak("<PRON SYM = " & strQuote & txtText.Text & strQuote & "/>", SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync)
            Else
                Beep()
                Status.Text = " Nothing to test"
            End If
        Catch
            Beep()
            Status.Text = Err.Description
        End Try
    End Sub

    Private Sub Voice_EndStream(ByVal StreamNumber As Integer, ByVal StreamPosition As Object) Handles Voice.EndStream
        If blnAnna = True Then
            txtText.Text = Mid(txtText.Text, 4, txtText.Text.Length - (2 + 2 + 1))
            Status.Text = " Conversion complete (MS Anna)"
        ElseIf blnATT = True Then
            txtText.Text = Mid(txtText.Text, 4, txtText.Text.Length - (2 + 1 + 2))
            Status.Text = " Conversion complete (AT&T)"
        Else
            txtText.Text = Mid(txtText.Text, 4, txtText.Text.Length - (2 + 2 + 2 + 1))
            Status.Text = " Conversion complete (Microsoft)"
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        End
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        Dim blnError As Boolean = False
        Try
            If tbxSpelling.Text = "" Then
                Exit Sub
            Else
                Lex.RemovePronunciation(tbxSpelling.Text, CInt(tbxLang.Text), SpeechLib.SpeechPartOfSpeech.SPPS_Unknown, "")
            End If
        Catch
            blnError = True
        End Try

        BindingContext(ds, "EditedWords").RemoveAt(BindingContext(ds, "EditedWords").Position)
        ds.AcceptChanges()
        UpdateView()
        Save()
        If blnError = False Then
            Status.Text = " Word was removed from lexicon and database"
        Else
            Beep()
            Status.Text = " Word was not present in lexicon. Removed from database"
        End If
    End Sub

    Private Sub UpdateView()
        lblCount.Text = (BindingContext(ds, "EditedWords").Position + 1).ToString & " of " & BindingContext(ds, "EditedWords").Count.ToString
        If BindingContext(ds, "EditedWords").Count = 0 Then
            btnDel.Enabled = False
        Else
            btnDel.Enabled = True
        End If
        If BindingContext(ds, "EditedWords").Count <= 1 Then
            btnPrev.Enabled = False
            btnNext.Enabled = False
            Exit Sub
        End If
        If BindingContext(ds, "EditedWords").Position + 1 = 1 Then
            btnPrev.Enabled = False
            btnNext.Enabled = True
        ElseIf BindingContext(ds, "EditedWords").Position + 1 = BindingContext(ds, "EditedWords").Count Then
            btnNext.Enabled = False
            btnPrev.Enabled = True
        Else
            btnPrev.Enabled = True
            btnNext.Enabled = True
        End If
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        BindingContext(ds, "EditedWords").Position -= 1
        UpdateView()
    End Sub

    Private Sub Save()
        ds.AcceptChanges()
        ds.WriteXml(Application.StartupPath + "\Words.xml")
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        BindingContext(ds, "EditedWords").Position += 1
        UpdateView()
    End Sub

    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Try
            Dim dt As DataTable
            Dim dr As DataRow
            For Each dt In ds.Tables
                For Each dr In dt.Rows
                    Lex.AddPronunciation(dr.Item("WordSpelling").ToString, CInt(dr.Item("WordLanguage")), CType(CInt(dr.Item("WordType")), SpeechLib.SpeechPartOfSpeech), dr.Item("WordPhonemes").ToString)
                Next
            Next
            Status.Text = " All words from database (if there were any) were added to lexicon"
            Voice = New SpeechLib.SpVoice
        Catch
            Beep()
            Status.Text = Err.Description
        End Try
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try
            Dim dt As DataTable
            Dim dr As DataRow
            For Each dt In ds.Tables
                For Each dr In dt.Rows
                    Lex.RemovePronunciation(dr.Item("WordSpelling").ToString, CInt(dr.Item("WordLanguage")), SpeechLib.SpeechPartOfSpeech.SPPS_Unknown, "")
                Next
            Next
            Status.Text = " All words from database (if there were any) were deleted from lexicon"
            Voice = New SpeechLib.SpVoice
        Catch
            Beep()
            Status.Text = Err.Description
        End Try
    End Sub
End Class
