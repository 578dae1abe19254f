Imports PronunciationEditor

''' <summary>The editor's jobs through frmMain with the SAPI 5 stand-in, on an empty Words.xml.</summary>
Public Class EditorTests
    Implements IDisposable

    Private ReadOnly editor As frmMain

    Public Sub New()
        ' Each test starts from an empty word database beside the program, so counts begin at 0 of
        ' 0 and no word is already present.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "Words.xml"), "<?xml version=""1.0"" standalone=""yes""?>" & vbLf & "<Words />")
        ' The form is created and shown inside Run, and every later touch of its controls goes
        ' through Run as well.
        editor = Run(Function()
                         Dim f As New frmMain
                         f.Show()
                         Return f
                     End Function)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() editor.Dispose())
    End Sub

    Private Function Status() As String
        Return Run(Function() editor.Status.Text)
    End Function

    Private Function Convert(ByVal word As String) As String
        Run(Sub()
                editor.TextField.Text = word
                editor.SpeakItBtn.PerformClick()
            End Sub)
        ' Statuses begin with a space; the phones are read back only once the conversion reports
        ' completion.
        Wait(Function() editor.Status.Text.StartsWith(" Conversion complete"))
        Return Run(Function() editor.txtText.Text.Trim())
    End Function

    ''' <summary>
    ''' No wait here: callers read the status right after, since the add button writes it within its
    ''' click.
    ''' </summary>
    Private Sub Add(ByVal word As String, ByVal phones As String)
        Run(Sub()
                editor.TextField.Text = word
                editor.txtText.Text = phones
                editor.btnAdd.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub Start_AcceptsTheDefaultVoiceAndBindsTheDatabase()
        Assert.Equal(" Ready for work", Status())
        Run(Sub()
                Assert.Equal("0 of 0", editor.lblCount.Text)
                Assert.False(editor.btnDel.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Convert_GivesTheWordsPhonesAndNothingWhenEmpty()
        ' The voice's own phones for the word, trimmed of surrounding white space.
        Assert.Equal("h @ l oU 1", Convert("hello"))
        Run(Sub()
                editor.TextField.Text = ""
                editor.SpeakItBtn.PerformClick()
            End Sub)
        Assert.Equal(" Nothing to convert", Status())
    End Sub

    <Fact>
    Public Sub Test_SpeaksAPronunciationAndNothingWhenEmpty()
        Run(Sub()
                editor.txtText.Text = ""
                editor.btnTest.PerformClick()
            End Sub)
        Assert.Equal(" Nothing to test", Status())
        ' A successful test leaves the earlier status untouched, so it still shows the message
        ' from the empty attempt.
        Run(Sub()
                editor.txtText.Text = "h @ l oU 1"
                editor.btnTest.PerformClick()
            End Sub)
        Assert.Equal(" Nothing to test", Status())
    End Sub

    <Fact>
    Public Sub Add_PutsTheWordInLexiconAndDatabaseOnce()
        Add("tomato", "t @ m A: t oU 1")
        Assert.Equal(" Word was added to lexicon and database", Status())
        Assert.Contains("<WordSpelling>tomato</WordSpelling>", IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "Words.xml")))
        ' Once added, the stored phones replace the voice's own for that word.
        Assert.Equal("t @ m A: t oU 1", Convert("tomato"))
        ' A second add of the same spelling is refused even with other phones.
        Add("tomato", "t @ m eI t oU 1")
        Assert.Equal(" This word is already present in database", Status())
        Add("", "x")
        Assert.Equal(" Nothing to add", Status())
    End Sub

    <Fact>
    Public Sub Browse_RemoveAndAllToAndFromTheLexicon()
        Add("alpha", "a l f @ 1")
        Add("bravo", "b r A: v oU 1")
        Run(Sub()
                ' After two adds the first record is current.
                Assert.Equal("1 of 2", editor.lblCount.Text)
                editor.btnNext.PerformClick()
                Assert.Equal("2 of 2", editor.lblCount.Text)
                Assert.Equal("bravo", editor.tbxSpelling.Text)
                Assert.False(editor.btnNext.Enabled)
                editor.btnPrev.PerformClick()
                Assert.Equal("alpha", editor.tbxSpelling.Text)
                ' Remove all clears the lexicon only: both rows stay, so deleting alpha next finds
                ' it absent from the lexicon and leaves 1 of 1.
                editor.btnRemoveAll.PerformClick()
            End Sub)
        Assert.Equal(" All words from database (if there were any) were deleted from lexicon", Status())
        Run(Sub() editor.btnDel.PerformClick())
        Assert.Equal(" Word was not present in lexicon. Removed from database", Status())
        Run(Sub()
                Assert.Equal("1 of 1", editor.lblCount.Text)
                ' Add all puts bravo back into the lexicon, so deleting it removes it from both
                ' and leaves 0 of 0.
                editor.btnAddAll.PerformClick()
            End Sub)
        Assert.Equal(" All words from database (if there were any) were added to lexicon", Status())
        Run(Sub() editor.btnDel.PerformClick())
        Assert.Equal(" Word was removed from lexicon and database", Status())
        Run(Sub() Assert.Equal("0 of 0", editor.lblCount.Text))
    End Sub
End Class
