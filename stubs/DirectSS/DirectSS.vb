' Stand-in for the SAPI 4 DirectSS text-to-speech control, which can't be had here. Its engines are
' the SAPI 5 stand-in's espeak-ng voices, and it speaks through that stand-in's SpVoice.
Namespace DirectSS

    Public Class DirectSS
        Public Event AudioStart(ByVal hi As Integer, ByVal lo As Integer)
        Public Event AudioStop(ByVal hi As Integer, ByVal lo As Integer)
        Public Event WordPosition(ByVal hi As Integer, ByVal lo As Integer, ByVal byteoffset As Integer)

        Private WithEvents _voice As New SpeechLib.SpVoice
        Private _speed As Integer = 175
        Private _volume As Integer = &HFFFF

        ''' <summary>Byte offset of the last word spoken, two bytes to a character.</summary>
        Public Property LastWordPosition As Integer

        Public ReadOnly Property CountEngines As Integer
            Get
                Return _voice.GetVoices().Count
            End Get
        End Property

        ''' <summary>The name of engine n, counted from 1.</summary>
        Public Function ModeName(ByVal n As Integer) As String
            Return _voice.GetVoices().Item(n - 1).GetDescription() & " (SAPI 4)"
        End Function

        ''' <summary>Switching the engine stops what it speaks.</summary>
        Public Sub [Select](ByVal n As Integer)
            AudioReset()
            _voice.Voice = _voice.GetVoices().Item(n - 1)
        End Sub

        Public Sub InitAudioDestMM(ByVal device As Integer)
            _voice.AudioOutput = _voice.GetAudioOutputs().Item(device)
        End Sub

        Public Sub Speak(ByVal text As String)
            _voice.Speak(text, SpeechLib.SpeechVoiceSpeakFlags.SVSFlagsAsync Or SpeechLib.SpeechVoiceSpeakFlags.SVSFIsNotXML)
        End Sub

        Public Sub AudioPause()
            _voice.Pause()
        End Sub

        Public Sub AudioResume()
            _voice.Resume()
        End Sub

        ''' <summary>Stops and drops what is queued; AudioStop follows.</summary>
        Public Sub AudioReset()
            _voice.Speak(Nothing, SpeechLib.SpeechVoiceSpeakFlags.SVSFPurgeBeforeSpeak)
            _voice.Resume()
        End Sub

        ''' <summary>Words a minute, 50 to 350; 175 is the SAPI 5 stand-in's rate 0.</summary>
        Public ReadOnly Property MinSpeed As Integer = 50
        Public ReadOnly Property MaxSpeed As Integer = 350
        Public Property Speed As Integer
            Get
                Return _speed
            End Get
            Set(ByVal value As Integer)
                _speed = value
                _voice.Rate = CInt(Math.Round(10 * Math.Log(value / 175) / Math.Log(2)))
            End Set
        End Property

        ''' <summary>0 to &amp;HFFFF on each channel; the speech takes the right one.</summary>
        Public ReadOnly Property MinVolumeRight As Integer = 0
        Public ReadOnly Property MaxVolumeRight As Integer = &HFFFF
        Public Property VolumeLeft As Integer
        Public Property VolumeRight As Integer
            Get
                Return _volume
            End Get
            Set(ByVal value As Integer)
                _volume = value
                _voice.Volume = value * 100 \ &HFFFF
            End Set
        End Property

        Private Sub OnStart(ByVal StreamNumber As Integer, ByVal StreamPosition As Object) Handles _voice.StartStream
            RaiseEvent AudioStart(0, 0)
        End Sub

        Private Sub OnWord(ByVal StreamNumber As Integer, ByVal StreamPosition As Object, ByVal CharacterPosition As Integer, ByVal Length As Integer) Handles _voice.Word
            LastWordPosition = CharacterPosition * 2
            RaiseEvent WordPosition(0, 0, LastWordPosition)
        End Sub

        Private Sub OnStop(ByVal StreamNumber As Integer, ByVal StreamPosition As Object) Handles _voice.EndStream
            RaiseEvent AudioStop(0, 0)
        End Sub
    End Class
End Namespace
