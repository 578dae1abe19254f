' Stand-in for Microsoft Word (its interop assembly Microsoft.Office.Interop.Word): Word is a host
' program that can't be had here. One application per process, opened on first use with the text
' file that the WORD_DOCUMENT environment variable names; each document is shown in a window whose
' text box holds its text, where a user can read, select and edit it. Positions count the
' characters of the document's text, in which a paragraph ends in one character (vbCr).
Namespace Microsoft.Office.Interop.Word

    Public Enum WdWindowState
        wdWindowStateNormal = 0
        wdWindowStateMaximize = 1
        wdWindowStateMinimize = 2
    End Enum

    Public Enum WdUnits
        wdWord = 2
        wdLine = 5
    End Enum

    Public Enum WdMovementType
        wdExtend = 1
    End Enum

    Public Enum WdGoToItem
        wdGoToLine = 3
    End Enum

    Public Enum WdGoToDirection
        wdGoToRelative = 2
    End Enum

    ''' <summary>Word's global object: every member acts on the process's one application.</summary>
    Public Class [Global]
        Public ReadOnly Property Application As Application
            Get
                Return Word.Application.Instance
            End Get
        End Property
        Public ReadOnly Property ActiveDocument As Document
            Get
                Return Application.ActiveDocument
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return Application.ActiveWindow
            End Get
        End Property
        Public ReadOnly Property Selection As Selection
            Get
                Return Application.Selection
            End Get
        End Property
    End Class

    Public Class Application
        Private Shared _instance As Application
        Private ReadOnly _open As New List(Of Document)

        Public Event DocumentOpen(ByVal Doc As Document)
        Public Event DocumentBeforeClose(ByVal Doc As Document, ByRef Cancel As Boolean)
        Public Event DocumentBeforeSave(ByVal Doc As Document, ByRef SaveAsUI As Boolean, ByRef Cancel As Boolean)

        Friend Shared ReadOnly Property Instance As Application
            Get
                If _instance Is Nothing Then
                    _instance = New Application
                    Dim path As String = Environment.GetEnvironmentVariable("WORD_DOCUMENT")
                    If Not String.IsNullOrEmpty(path) Then _instance.Documents.Open(path)
                End If
                Return _instance
            End Get
        End Property

        Private Sub New()
        End Sub

        Public ReadOnly Property Documents As New Documents(Me)

        Friend ReadOnly Property List As List(Of Document)
            Get
                Return _open
            End Get
        End Property

        ''' <summary>Throws Word's "no document is open" error (VB error 4248) when there is none.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                If _open.Count = 0 Then Throw New System.Runtime.InteropServices.COMException( _
                    "This command is not available because no document is open.", &H800A1098)
                Return _open(_open.Count - 1)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.Window
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Selection
            End Get
        End Property

        Public ReadOnly Property Caption As String
            Get
                Return "Microsoft Word"
            End Get
        End Property

        Public Property WindowState As WdWindowState
            Get
                Return ActiveWindow.WindowState
            End Get
            Set(ByVal value As WdWindowState)
                ActiveWindow.WindowState = value
            End Set
        End Property

        Friend Sub OnOpen(ByVal doc As Document)
            RaiseEvent DocumentOpen(doc)
        End Sub

        Friend Function OnBeforeClose(ByVal doc As Document) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent DocumentBeforeClose(doc, cancel)
            Return cancel
        End Function

        Friend Function OnBeforeSave(ByVal doc As Document) As Boolean
            Dim saveAsUI As Boolean = False, cancel As Boolean = False
            RaiseEvent DocumentBeforeSave(doc, saveAsUI, cancel)
            Return cancel
        End Function
    End Class

    Public Class Documents
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        ''' <summary>Opens a text file as the active document, shows its window and raises DocumentOpen.</summary>
        Public Function Open(ByVal FileName As String) As Document
            Dim doc As New Document(_app, System.IO.Path.GetFullPath(FileName))
            _app.List.Add(doc)
            doc.Window.Form.Show()
            doc.Window.Box.Select(0, 0)
            _app.OnOpen(doc)
            Return doc
        End Function
    End Class

    Public Class Document
        Private ReadOnly _app As Application
        Friend ReadOnly Window As Window
        Friend ReadOnly Selection As Selection
        Private _saved As Boolean = True

        Friend Sub New(ByVal app As Application, ByVal fullName As String)
            _app = app
            Me.FullName = fullName
            Dim text As String = System.IO.File.ReadAllText(fullName)
            Window = New Window(Name & " - Microsoft Word", text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf))
            Selection = New Selection(Window.Box)
            AddHandler Window.Box.TextChanged, Sub() _saved = False
        End Sub

        Public ReadOnly Property FullName As String

        Public ReadOnly Property Name As String
            Get
                Return System.IO.Path.GetFileName(FullName)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return System.IO.Path.GetDirectoryName(FullName)
            End Get
        End Property

        ''' <summary>False once the text was edited after the last open or save.</summary>
        Public ReadOnly Property Saved As Boolean
            Get
                Return _saved
            End Get
        End Property

        ''' <summary>Makes this the active document and brings its window forward.</summary>
        Public Sub Activate()
            _app.List.Remove(Me)
            _app.List.Add(Me)
            Window.Form.Activate()
        End Sub

        ''' <summary>Raises DocumentBeforeSave, then writes the text unless a handler cancelled.</summary>
        Public Sub Save()
            If _app.OnBeforeSave(Me) Then Exit Sub
            System.IO.File.WriteAllText(FullName, Window.Box.Text)
            _saved = True
        End Sub

        ''' <summary>Raises DocumentBeforeClose, then closes the window unless a handler cancelled.</summary>
        Public Sub Close()
            If _app.OnBeforeClose(Me) Then Exit Sub
            _app.List.Remove(Me)
            Window.Form.Close()
        End Sub
    End Class

    Public Class Window
        Friend ReadOnly Form As New Form
        Friend ReadOnly Box As New TextBox

        Friend Sub New(ByVal caption As String, ByVal text As String)
            Form.Text = caption
            Form.Size = New System.Drawing.Size(640, 400)
            Form.StartPosition = FormStartPosition.Manual
            Form.Location = New System.Drawing.Point(0, 340)
            Box.Multiline = True
            Box.ScrollBars = ScrollBars.Vertical
            Box.HideSelection = False
            Box.Dock = DockStyle.Fill
            Box.Text = text
            Form.Controls.Add(Box)
        End Sub

        Public ReadOnly Property Caption As String
            Get
                Return Form.Text
            End Get
        End Property

        Public Property WindowState As WdWindowState
            Get
                Select Case Form.WindowState
                    Case FormWindowState.Minimized : Return WdWindowState.wdWindowStateMinimize
                    Case FormWindowState.Maximized : Return WdWindowState.wdWindowStateMaximize
                    Case Else : Return WdWindowState.wdWindowStateNormal
                End Select
            End Get
            Set(ByVal value As WdWindowState)
                Select Case value
                    Case WdWindowState.wdWindowStateMinimize : Form.WindowState = FormWindowState.Minimized
                    Case WdWindowState.wdWindowStateMaximize : Form.WindowState = FormWindowState.Maximized
                    Case Else : Form.WindowState = FormWindowState.Normal
                End Select
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The selection of a document, shown in its window's text box: Start and End are clamped to the
    ''' text, moving Start past End moves End with it, and setting End before Start moves Start. A
    ''' selection that the user makes in the window becomes the document's.
    ''' </summary>
    Public Class Selection
        Private ReadOnly _box As TextBox
        Private _start, _end As Integer

        Friend Sub New(ByVal box As TextBox)
            _box = box
            AddHandler box.MouseUp, Sub() Pull()
            AddHandler box.KeyUp, Sub() Pull()
            AddHandler box.TextChanged, Sub() Pull()
        End Sub

        Private ReadOnly Property DocText As String
            Get
                Return _box.Text.Replace(vbCrLf, vbCr)
            End Get
        End Property

        ' A paragraph end is one character in the document and two (CR LF) in the text box.
        Private Function ToBox(ByVal pos As Integer) As Integer
            Return pos + DocText.Substring(0, pos).Split(vbCr(0)).Length - 1
        End Function

        Private Function ToDoc(ByVal pos As Integer) As Integer
            pos = Math.Min(pos, _box.Text.Length)
            Return pos - _box.Text.Substring(0, pos).Split(vbLf(0)).Length + 1
        End Function

        ' Mono's text box may report a selection that runs past its text, so both ends are clamped.
        Private Sub Pull()
            _start = ToDoc(_box.SelectionStart)
            _end = Math.Max(_start, ToDoc(_box.SelectionStart + _box.SelectionLength))
        End Sub

        Private Sub Place(ByVal s As Integer, ByVal e As Integer)
            Dim length As Integer = DocText.Length
            _start = Math.Max(0, Math.Min(s, length))
            _end = Math.Max(0, Math.Min(e, length))
            Dim boxStart As Integer = ToBox(_start)
            _box.Select(boxStart, ToBox(_end) - boxStart)
        End Sub

        Public Property Start As Integer
            Get
                Return _start
            End Get
            Set(ByVal value As Integer)
                Place(value, Math.Max(value, _end))
            End Set
        End Property

        Public Property [End] As Integer
            Get
                Return _end
            End Get
            Set(ByVal value As Integer)
                Place(Math.Min(_start, value), value)
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return DocText.Substring(Start, [End] - Start)
            End Get
        End Property

        ''' <summary>
        ''' To a line, as it is called (relative, Count 0): collapses to the start of the selection's
        ''' line, a line being a paragraph here. The documents here hold no other items (endnotes and
        ''' such), so for those the selection stays. Then scrolls the selection into view.
        ''' </summary>
        Public Sub [GoTo](Optional ByVal What As Object = Nothing, Optional ByVal Which As Object = Nothing, Optional ByVal Count As Object = Nothing)
            If TypeOf What Is WdGoToItem AndAlso CType(What, WdGoToItem) = WdGoToItem.wdGoToLine Then
                Dim lineStart As Integer = DocText.Substring(0, _start).LastIndexOf(vbCr) + 1
                Place(lineStart, lineStart)
            End If
            _box.ScrollToCaret()
        End Sub

        ''' <summary>Extends the end over Count words, each word with the spaces that follow it.</summary>
        Public Function MoveRight(ByVal Unit As WdUnits, ByVal Count As Integer, ByVal Extend As WdMovementType) As Integer
            Dim text As String = DocText, p As Integer = [End]
            For i As Integer = 1 To Count
                If p >= text.Length Then Exit For
                If Char.IsLetterOrDigit(text(p)) Then
                    Do While p < text.Length AndAlso Char.IsLetterOrDigit(text(p))
                        p += 1
                    Loop
                Else
                    p += 1
                End If
                Do While p < text.Length AndAlso text(p) = " "c
                    p += 1
                Loop
            Next
            [End] = p
            Return Count
        End Function
    End Class
End Namespace

''' <summary>
''' Visual Basic's AppActivate(title) finds no window titles under Mono and always throws. This one,
''' in the global namespace, is found before the Microsoft.VisualBasic import: it activates the open
''' window with that caption, and otherwise does what Visual Basic's own does.
''' </summary>
Public Module AppActivateStandIn
    Public Sub AppActivate(ByVal Title As String)
        For Each f As Form In Application.OpenForms
            If f.Text = Title Then
                f.Activate()
                Exit Sub
            End If
        Next
        Microsoft.VisualBasic.Interaction.AppActivate(Title)
    End Sub
End Module
