' Stand-in for the SAPI 5 speech platform (its interop assembly SpeechLib), which can't be had here.
' The engine's work is done by espeak-ng (speech and phonemes) and sox (wave formats). This machine
' has no audio device: speech to the output device is paced in time but not played, and speech to
' an SpFileStream is written as a real .wav file in the stream's format.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace SpeechLib

    Public Enum SpeechVoiceSpeakFlags
        SVSFDefault = 0
        SVSFlagsAsync = 1
        SVSFPurgeBeforeSpeak = 2
        SVSFIsXML = 8
        SVSFIsNotXML = 16
        SVSFNLPSpeakPunc = 64
    End Enum

    ''' <summary>From 4 on, four a sample rate: 8 bit mono, 8 bit stereo, 16 bit mono, 16 bit stereo.</summary>
    Public Enum SpeechAudioFormatType
        SAFT8kHz8BitMono = 4
        SAFT8kHz8BitStereo
        SAFT8kHz16BitMono
        SAFT8kHz16BitStereo
        SAFT11kHz8BitMono
        SAFT11kHz8BitStereo
        SAFT11kHz16BitMono
        SAFT11kHz16BitStereo
        SAFT12kHz8BitMono
        SAFT12kHz8BitStereo
        SAFT12kHz16BitMono
        SAFT12kHz16BitStereo
        SAFT16kHz8BitMono
        SAFT16kHz8BitStereo
        SAFT16kHz16BitMono
        SAFT16kHz16BitStereo
        SAFT22kHz8BitMono
        SAFT22kHz8BitStereo
        SAFT22kHz16BitMono
        SAFT22kHz16BitStereo
        SAFT24kHz8BitMono
        SAFT24kHz8BitStereo
        SAFT24kHz16BitMono
        SAFT24kHz16BitStereo
        SAFT32kHz8BitMono
        SAFT32kHz8BitStereo
        SAFT32kHz16BitMono
        SAFT32kHz16BitStereo
        SAFT44kHz8BitMono
        SAFT44kHz8BitStereo
        SAFT44kHz16BitMono
        SAFT44kHz16BitStereo
        SAFT48kHz8BitMono
        SAFT48kHz8BitStereo
        SAFT48kHz16BitMono
        SAFT48kHz16BitStereo
    End Enum

    Public Enum SpeechStreamFileMode
        SSFMCreateForWrite = 3
    End Enum

    Public Enum SpeechVisemeFeature
        SVF_None = 0
        SVF_Stressed = 1
        SVF_Emphasis = 2
    End Enum

    Public Enum SpeechPartOfSpeech
        SPPS_Unknown = 0
        SPPS_Noun = &H1000
        SPPS_Verb = &H2000
        SPPS_Modifier = &H3000
        SPPS_Function = &H4000
        SPPS_Interjection = &H5000
    End Enum

    ''' <summary>A voice (an espeak-ng language) or an audio output.</summary>
    Public Class SpObjectToken
        Friend Description As String
        Friend Language As String
        Friend LangId As Integer

        ''' <summary>
        ''' Locale is ignored here and the one description is returned, whereas SAPI gives the
        ''' token's description for the locale asked for.
        ''' </summary>
        Public Function GetDescription(Optional ByVal Locale As Integer = 0) As String
            Return Description
        End Function
    End Class

    Public Class SpObjectTokens
        Private ReadOnly _items As List(Of SpObjectToken)

        Friend Sub New(ByVal items As List(Of SpObjectToken))
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As SpObjectToken
            Return _items(Index)
        End Function
    End Class

    Public Class SpAudioFormat
        Public Property Type As SpeechAudioFormatType = SpeechAudioFormatType.SAFT22kHz16BitMono
    End Class

    Public Interface ISpeechBaseStream
        Property Format As SpAudioFormat
    End Interface

    ''' <summary>The audio device: what is spoken to it is paced in time and not played.</summary>
    Public Class SpMMAudioOut
        Implements ISpeechBaseStream
        Public Property Format As New SpAudioFormat Implements ISpeechBaseStream.Format
    End Class

    ''' <summary>A .wav file: each Speak to it adds its speech, converted to Format; Close writes the file.</summary>
    Public Class SpFileStream
        Implements ISpeechBaseStream
        Public Property Format As New SpAudioFormat Implements ISpeechBaseStream.Format
        Private _path As String
        Private ReadOnly _parts As New List(Of String)

        ''' <summary>
        ''' FileMode and DoEvents are ignored and no file is made until Close, unlike SAPI, whose
        ''' Open with SSFMCreateForWrite creates the file at once.
        ''' </summary>
        Public Sub Open(ByVal FileName As String, Optional ByVal FileMode As SpeechStreamFileMode = SpeechStreamFileMode.SSFMCreateForWrite, Optional ByVal DoEvents As Boolean = False)
            _path = FileName
            _parts.Clear()
        End Sub

        Friend Sub Append(ByVal wav As String)
            Dim i As Integer = Format.Type - SpeechAudioFormatType.SAFT8kHz8BitMono
            Dim rates() As Integer = {8000, 11025, 12000, 16000, 22050, 24000, 32000, 44100, 48000}
            Dim part As String = wav & ".part.wav"
            Engine.Run("sox", Engine.Quote(wav) & " -r " & rates(i \ 4) & " -b " & If(i Mod 4 >= 2, 16, 8) & " -c " & (i Mod 2 + 1) & " " & Engine.Quote(part))
            _parts.Add(part)
        End Sub

        ''' <summary>
        ''' A stream that was never spoken to writes no file here, while a SAPI file stream, once
        ''' opened for writing, leaves a file even when empty.
        ''' </summary>
        Public Sub Close()
            If _parts.Count > 0 Then Engine.Run("sox", String.Join(" ", _parts.ConvertAll(AddressOf Engine.Quote)) & " " & Engine.Quote(_path))
            _parts.ForEach(AddressOf File.Delete)
            _parts.Clear()
        End Sub
    End Class

    ''' <summary>The engine's shared work: voices, outputs, phone ids, the user lexicon, espeak-ng and sox.</summary>
    Friend Module Engine
        Friend ReadOnly Voices As New List(Of SpObjectToken) From {
            New SpObjectToken With {.Description = "Microsoft Windows Default Voice (espeak-ng English)", .Language = "en", .LangId = 1033},
            New SpObjectToken With {.Description = "espeak-ng Russian", .Language = "ru", .LangId = 1049}}
        Friend ReadOnly Outputs As New List(Of SpObjectToken) From {
            New SpObjectToken With {.Description = "Default audio device (paced, not played)"}}
        ' Phone ids are handed out as phones are first met; SpPhoneConverter reads them back.
        Friend ReadOnly Phones As New List(Of String)
        Private ReadOnly LexiconFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "SpeechLib", "UserLexicon.txt")

        Friend Function Run(ByVal exe As String, ByVal args As String) As String
            Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New IOException(exe & " " & args & " failed")
                Return output
            End Using
        End Function

        Friend Function Quote(ByVal s As String) As String
            Return """" & s.Replace("""", "\""") & """"
        End Function

        Private Function TextFile(ByVal text As String) As String
            Dim f As String = Path.GetTempFileName()
            File.WriteAllText(f, text, New Text.UTF8Encoding(False))
            Return f
        End Function

        ''' <summary>Speaks espeak-ng input (phonemes in [[ ]]) into a temporary .wav and returns its path.</summary>
        Friend Function Synthesize(ByVal text As String, ByVal voice As SpObjectToken, ByVal rate As Integer, ByVal volume As Integer, ByVal punct As Boolean) As String
            Dim input As String = TextFile(text), wav As String = input & ".wav"
            Run("espeak-ng", "-v " & voice.Language & " -s " & CInt(175 * 2 ^ (rate / 10)) & " -a " & volume & If(punct, " --punct", "") & " -w " & Quote(wav) & " -f " & Quote(input))
            File.Delete(input)
            Return wav
        End Function

        ''' <summary>espeak-ng's phonemes of a word, SAPI style: phones split by spaces, 1 or 2 after a stressed phone.</summary>
        Friend Function WordPhones(ByVal word As String, ByVal voice As SpObjectToken) As String
            Dim input As String = TextFile(word)
            Dim output As String = Run("espeak-ng", "-q -x --sep="" "" -v " & voice.Language & " -f " & Quote(input))
            File.Delete(input)
            Dim phones As New List(Of String)
            For Each t As String In output.Split({" "c, ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                Dim stress As String = If(t.StartsWith("'"), "1", If(t.StartsWith(","), "2", ""))
                If stress <> "" Then t = t.Substring(1)
                If t <> "" Then phones.Add(t)
                If stress <> "" Then phones.Add(stress)
            Next
            Return String.Join(" ", phones)
        End Function

        ''' <summary>SAPI-style phones as espeak-ng phoneme input: a 1 or 2 becomes a stress mark before its phone.</summary>
        Friend Function PhonemeInput(ByVal phones As String) As String
            Dim parts As New List(Of String)
            For Each t As String In phones.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                If (t = "1" OrElse t = "2") AndAlso parts.Count > 0 Then
                    parts(parts.Count - 1) = If(t = "1", "'", ",") & parts(parts.Count - 1)
                ElseIf t <> "_" Then
                    parts.Add(t)
                End If
            Next
            Return "[[" & String.Join("", parts) & "]]"
        End Function

        Friend Function PhoneId(ByVal phone As String) As Short
            SyncLock Phones
                If Not Phones.Contains(phone) Then Phones.Add(phone)
                Return CShort(Phones.IndexOf(phone) + 1)
            End SyncLock
        End Function

        ''' <summary>The user lexicon, one "word TAB language TAB part of speech TAB phones" a line.</summary>
        Friend Function LexiconLines() As List(Of String())
            If Not File.Exists(LexiconFile) Then Return New List(Of String())
            Return File.ReadAllLines(LexiconFile).Select(Function(l) l.Split(ControlChars.Tab)).ToList()
        End Function

        Friend Sub WriteLexicon(ByVal lines As List(Of String()))
            Directory.CreateDirectory(Path.GetDirectoryName(LexiconFile))
            File.WriteAllLines(LexiconFile, lines.Select(Function(l) String.Join(ControlChars.Tab, l)))
        End Sub

        Friend Function Lookup(ByVal word As String, ByVal langId As Integer, ByVal lines As List(Of String())) As String
            Dim hit As String() = lines.FindLast(Function(l) String.Equals(l(0), word, StringComparison.OrdinalIgnoreCase) AndAlso l(1) = CStr(langId))
            Return If(hit Is Nothing, Nothing, hit(3))
        End Function
    End Module

    Public Class SpVoice
        Public Event StartStream(ByVal StreamNumber As Integer, ByVal StreamPosition As Object)
        Public Event EndStream(ByVal StreamNumber As Integer, ByVal StreamPosition As Object)
        Public Event Word(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal CharacterPosition As Integer, ByVal Length As Integer)
        Public Event Phoneme(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal Duration As Integer, ByVal NextPhoneId As Short, ByVal Feature As SpeechVisemeFeature, ByVal CurrentPhoneId As Short)
        Public Event VoiceChange(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal VoiceObjectToken As SpObjectToken)

        Public Property Voice As SpObjectToken = Engine.Voices(0)
        Public Property Rate As Integer = 0
        Public Property Volume As Integer = 100
        ''' <summary>
        ''' Stored but never read here: the output format never changes with it, unlike SAPI, where
        ''' it decides whether the next output set may change the format.
        ''' </summary>
        Public Property AllowAudioOutputFormatChangesOnNextSet As Boolean = True
        Public Property AudioOutputStream As ISpeechBaseStream = New SpMMAudioOut
        Private _output As SpObjectToken = Engine.Outputs(0)

        ' Streams run one after another; a purge raises the generation, which ends the running one.
        Private _tail As Tasks.Task = Tasks.Task.FromResult(0)
        Private _streams, _generation, _skip As Integer
        Private _paused As Boolean

        ''' <summary>Choosing an output gives the voice a new stream to that device.</summary>
        Public Property AudioOutput As SpObjectToken
            Get
                Return _output
            End Get
            Set(ByVal value As SpObjectToken)
                _output = value
                AudioOutputStream = New SpMMAudioOut
            End Set
        End Property

        ''' <summary>
        ''' Both attribute filters are ignored here and every voice is returned, unlike SAPI, which
        ''' returns only the tokens that match the required attributes.
        ''' </summary>
        Public Function GetVoices(Optional ByVal RequiredAttributes As String = "", Optional ByVal OptionalAttributes As String = "") As SpObjectTokens
            Return New SpObjectTokens(Engine.Voices)
        End Function

        ''' <summary>
        ''' The attribute filters are ignored here too, so the one paced output always comes back.
        ''' </summary>
        Public Function GetAudioOutputs(Optional ByVal RequiredAttributes As String = "", Optional ByVal OptionalAttributes As String = "") As SpObjectTokens
            Return New SpObjectTokens(Engine.Outputs)
        End Function

        Public Function Speak(ByVal Text As String, Optional ByVal Flags As SpeechVoiceSpeakFlags = SpeechVoiceSpeakFlags.SVSFDefault) As Integer
            If (Flags And SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak) <> 0 Then
                Interlocked.Increment(_generation)
                _skip = 0
            End If
            If String.IsNullOrEmpty(Text) Then Return 0
            Dim number As Integer = Interlocked.Increment(_streams), generation As Integer = _generation
            Dim context As SynchronizationContext = SynchronizationContext.Current
            Dim target As SpFileStream = TryCast(AudioOutputStream, SpFileStream), voiceNow As SpObjectToken = Voice
            SyncLock Me
                _tail = _tail.ContinueWith(Sub(t) RunStream(number, Text, Flags, generation, context, target, voiceNow))
            End SyncLock
            If (Flags And SpeechVoiceSpeakFlags.SVSFlagsAsync) = 0 Then WaitUntilDone(-1)
            Return number
        End Function

        Public Function WaitUntilDone(ByVal msTimeout As Integer) As Boolean
            Return _tail.Wait(msTimeout)
        End Function

        Public Sub Pause()
            _paused = True
        End Sub

        Public Sub [Resume]()
            _paused = False
        End Sub

        ''' <summary>Moves on NumItems sentences from the one being spoken.</summary>
        Public Function Skip(ByVal Type As String, ByVal NumItems As Integer) As Integer
            _skip = NumItems
            Return NumItems
        End Function

        Private Class Piece
            Public Pos, Length As Integer
            Public Input, Phones As String
        End Class

        ''' <summary>Splits the text into sentences of words; XML tags are dropped, PRON tags give phones.</summary>
        Private Function Sentences(ByVal text As String, ByVal flags As SpeechVoiceSpeakFlags, ByVal voice As SpObjectToken) As List(Of List(Of Piece))
            Dim xml As Boolean = (flags And SpeechVoiceSpeakFlags.SVSFIsXML) <> 0 OrElse
                ((flags And SpeechVoiceSpeakFlags.SVSFIsNotXML) = 0 AndAlso text.TrimStart().StartsWith("<"))
            Dim result As New List(Of List(Of Piece)) From {New List(Of Piece)}
            Dim lexicon As List(Of String()) = Engine.LexiconLines()
            For Each m As Match In Regex.Matches(text, If(xml, "<[^>]*>|", "") & "[\p{L}\p{N}]+(?:['-][\p{L}\p{N}]+)*|[.!?]+|[\r\n]+|\S")
                Dim current As List(Of Piece) = result(result.Count - 1)
                Dim pron As Match = Regex.Match(m.Value, "^<PRON\s+SYM\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase)
                If pron.Success Then
                    current.Add(New Piece With {.Pos = m.Index, .Length = m.Length, .Input = Engine.PhonemeInput(pron.Groups(1).Value), .Phones = pron.Groups(1).Value})
                ElseIf xml AndAlso m.Value.StartsWith("<") Then
                    ' Every XML tag but PRON is dropped here, so rate, volume, silence and other
                    ' SAPI tags change nothing in the speech, unlike SAPI, which applies them.
                    Continue For
                ElseIf Char.IsLetterOrDigit(m.Value(0)) Then
                    Dim lex As String = Engine.Lookup(m.Value, voice.LangId, lexicon)
                    current.Add(New Piece With {.Pos = m.Index, .Length = m.Length, .Input = If(lex Is Nothing, m.Value, Engine.PhonemeInput(lex)), .Phones = lex})
                Else
                    ' Punctuation is spoken with the words around it; a sentence ends at . ! ? or a line end.
                    current.Add(New Piece With {.Pos = m.Index, .Input = m.Value.Trim()})
                    If Regex.IsMatch(m.Value, "^[.!?\r\n]") Then result.Add(New List(Of Piece))
                End If
            Next
            result.RemoveAll(Function(s) Not s.Exists(Function(p) p.Length > 0))
            Return result
        End Function

        Private Sub Post(ByVal context As SynchronizationContext, ByVal action As Action)
            If context Is Nothing Then action() Else context.Post(Sub(state) action(), Nothing)
        End Sub

        ''' <summary>Raises Word for a word, and Phoneme for its phones (the lexicon's, the PRON tag's or espeak-ng's) when someone listens.</summary>
        Private Sub RaiseWord(ByVal number As Integer, ByVal piece As Piece, ByVal voice As SpObjectToken, ByVal context As SynchronizationContext, ByVal phones As List(Of String))
            If piece.Length = 0 Then Exit Sub
            ' StreamPosition is always 0 here, where SAPI gives the audio byte position of the
            ' word.
            Post(context, Sub() RaiseEvent Word(number, 0, piece.Pos, piece.Length))
            If PhonemeEvent IsNot Nothing Then phones.AddRange(If(piece.Phones, Engine.WordPhones(piece.Input, voice)).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
        End Sub

        ''' <summary>The phone stream opens with a silence and ends with a sentence end and a silence.</summary>
        Private Sub RaisePhonemes(ByVal number As Integer, ByVal phones As List(Of String), ByVal context As SynchronizationContext)
            If PhonemeEvent Is Nothing Then Exit Sub
            phones.Insert(0, "_")
            phones.AddRange({".", "_"})
            For i As Integer = 0 To phones.Count - 1
                If phones(i) = "1" OrElse phones(i) = "2" Then Continue For
                Dim feature As SpeechVisemeFeature = SpeechVisemeFeature.SVF_None
                If i + 1 < phones.Count AndAlso phones(i + 1) = "1" Then feature = SpeechVisemeFeature.SVF_Stressed
                If i + 1 < phones.Count AndAlso phones(i + 1) = "2" Then feature = SpeechVisemeFeature.SVF_Emphasis
                Dim current As Short = Engine.PhoneId(phones(i))
                Dim nextPhone As String = phones.Skip(i + 1).FirstOrDefault(Function(p) p <> "1" AndAlso p <> "2")
                Dim following As Short = If(nextPhone Is Nothing, 0S, Engine.PhoneId(nextPhone))
                ' Duration is a fixed 80 here and the id is this stub's own numbering, whereas
                ' SAPI reports the phoneme's real duration in milliseconds and an id from the
                ' language's fixed phone set.
                Post(context, Sub() RaiseEvent Phoneme(number, 0, 80, following, feature, current))
            Next
        End Sub

        ''' <summary>Waits until the paced clock reaches the time; False when the stream is purged or skipped.</summary>
        Private Function WaitUntil(ByVal clock As Stopwatch, ByVal seconds As Double, ByVal generation As Integer) As Boolean
            Do
                If generation <> _generation OrElse _skip > 0 Then Return False
                If clock.Elapsed.TotalSeconds >= seconds Then Return True
                If _paused Then clock.Stop() Else clock.Start()
                Thread.Sleep(10)
            Loop
        End Function

        Private Sub RunStream(ByVal number As Integer, ByVal text As String, ByVal flags As SpeechVoiceSpeakFlags, ByVal generation As Integer,
                              ByVal context As SynchronizationContext, ByVal target As SpFileStream, ByVal voice As SpObjectToken)
            If generation <> _generation Then Exit Sub
            Post(context, Sub() RaiseEvent StartStream(number, 0))
            Post(context, Sub() RaiseEvent VoiceChange(number, 0, voice))
            Dim punct As Boolean = (flags And SpeechVoiceSpeakFlags.SVSFNLPSpeakPunc) <> 0
            Dim phones As New List(Of String)
            Try
                Dim list As List(Of List(Of Piece)) = Sentences(text, flags, voice)
                If target IsNot Nothing Then
                    ' A file gets the whole text at once, with no pacing.
                    Dim wav As String = Engine.Synthesize(String.Join(" ", list.SelectMany(Function(s) s).Select(Function(p) p.Input)), voice, Rate, Volume, punct)
                    target.Append(wav)
                    File.Delete(wav)
                    list.SelectMany(Function(s) s).ToList().ForEach(Sub(p) RaiseWord(number, p, voice, context, phones))
                Else
                    Dim index As Integer = 0
                    Do While index < list.Count AndAlso generation = _generation
                        Dim sentence As List(Of Piece) = list(index)
                        Dim wav As String = Engine.Synthesize(String.Join(" ", sentence.Select(Function(p) p.Input)), voice, Rate, Volume, punct)
                        Dim seconds As Double = (New FileInfo(wav).Length - 44) / (22050 * 2)
                        File.Delete(wav)
                        ' Each word is raised when the paced clock reaches its share of the sentence.
                        Dim total As Integer = sentence.Sum(Function(p) p.Length), done As Integer = 0
                        Dim clock As Stopwatch = Stopwatch.StartNew()
                        For Each piece As Piece In sentence
                            If Not WaitUntil(clock, seconds * done / total, generation) Then Exit For
                            RaiseWord(number, piece, voice, context, phones)
                            done += piece.Length
                        Next
                        WaitUntil(clock, seconds, generation)
                        index += Math.Max(1, _skip)
                        _skip = 0
                    Loop
                End If
            Finally
                RaisePhonemes(number, phones, context)
                Post(context, Sub() RaiseEvent EndStream(number, 0))
            End Try
        End Sub
    End Class

    Public Class SpVoiceClass
        Inherits SpVoice
    End Class

    Public Class SpPhoneConverter
        Public Property LanguageId As Integer

        ''' <summary>
        ''' One id is taken, not an array, and LanguageId is ignored: ids map through the list of
        ''' phones met so far, unlike SAPI, which turns an array of ids into space-separated phones
        ''' of the LanguageId's phone set.
        ''' </summary>
        Public Function IdToPhone(ByVal IdArray As Object) As String
            SyncLock Engine.Phones
                Return Engine.Phones(CInt(IdArray) - 1)
            End SyncLock
        End Function
    End Class

    Public Class SpPhoneConverterClass
        Inherits SpPhoneConverter
    End Class

    ''' <summary>The user lexicon, kept for the user across runs; Speak and the phonemes use it.</summary>
    Public Class SpLexicon
        Public Sub AddPronunciation(ByVal bstrWord As String, ByVal LangId As Integer, Optional ByVal PartOfSpeech As SpeechPartOfSpeech = SpeechPartOfSpeech.SPPS_Unknown, Optional ByVal bstrPronunciation As String = "")
            Dim lines As List(Of String()) = Engine.LexiconLines()
            lines.Add({bstrWord, CStr(LangId), CStr(CInt(PartOfSpeech)), bstrPronunciation.Trim()})
            Engine.WriteLexicon(lines)
        End Sub

        ''' <summary>An empty pronunciation removes all of the word's; a word that is not there throws.</summary>
        Public Sub RemovePronunciation(ByVal bstrWord As String, ByVal LangId As Integer, Optional ByVal PartOfSpeech As SpeechPartOfSpeech = SpeechPartOfSpeech.SPPS_Unknown, Optional ByVal bstrPronunciation As String = "")
            Dim lines As List(Of String()) = Engine.LexiconLines()
            ' The word is matched with case, while speech looks words up without it, and
            ' PartOfSpeech plays no part in which entries go.
            Dim removed As Integer = lines.RemoveAll(Function(l) l(0) = bstrWord AndAlso l(1) = CStr(LangId) AndAlso (bstrPronunciation = "" OrElse l(3) = bstrPronunciation.Trim()))
            If removed = 0 Then Throw New System.Runtime.InteropServices.COMException("The word is not in the lexicon.")
            Engine.WriteLexicon(lines)
        End Sub
    End Class

    Public Class SpLexiconClass
        Inherits SpLexicon
    End Class
End Namespace
