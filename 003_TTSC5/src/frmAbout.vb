''' <summary>
''' Shows the About window, which fades in when it loads and fades out before it closes, with one
''' timer stepping the opacity by 2% per tick. The blnClosing flag sets the direction. The close
''' button, the logo and the mail link all reuse the fade-out path, and the logo and mail link first
''' set the shared flags in Declarations. The help button opens the local help file, and the update
''' button asks a web service whether a newer version exists.
''' </summary>
Public Class frmAbout
    ''' <summary>
    ''' Once set to True it is never reset, so every later tick fades the form out.
    ''' </summary>
    Private blnClosing As Boolean = False

    Private Sub btnClose_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btnClose.Click
        blnClosing = True  'True=Закрывается, False=Открывается
        Application.DoEvents()
        ' If this is clicked during the fade-in, the fade-out starts from the partial opacity
        ' reached so far.
        Timer.Enabled = True
    End Sub

    Private Sub llblMail_LinkClicked(ByVal sender As System.Object, _
                                       ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                       Handles llblMail.LinkClicked
        llblMail.LinkVisited = True
        blnMail = True
        btnClose_Click(Me, EventArgs.Empty)
    End Sub

    Private Sub pbxLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbxLogo.Click
        blnInet = True
        btnClose_Click(Me, EventArgs.Empty)
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnHelp.Click
        Application.DoEvents()
        ' Expects the help file beside the executable; a failure to open it is reported here.
        Dim psi As New ProcessStartInfo(Application.StartupPath & "\ttsc.chm")
        psi.WindowStyle = ProcessWindowStyle.Maximized
        Try
            Process.Start(psi)
        Catch ex As Exception
            MsgBox("Ошибка открытия справки" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, )
        End Try
        Application.DoEvents()
        ' This closes the form at once, without the timer fade.
        Me.Close()
        Application.DoEvents()
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' Shown as a waiting notice while the web call blocks, and closed and disposed on every
        ' exit path.
        Dim frmPlease As New frmTransfer
        Try
            frmPlease.Show()
            Application.DoEvents()
            Dim ttsc As New TTSCWeb.TTSCWeb
            ttsc.Url = "http://ttscweb.example/TTSCWeb.asmx"
            ' The timeout is in milliseconds (10 seconds). A timeout raises an exception, which
            ' the Catch below handles.
            ttsc.Timeout = 10000
            ' Only the exact replies "True" and "False" are recognised. Any other string is
            ' treated as a server fault.
            Dim strUpdate As String = ttsc.UpdatePresent("05130503")
            Dim strMsg As String
            Select Case strUpdate
                Case "True"
                    strMsg = "Доступна более новая версия программы" & vbNewLine & vbNewLine & _
                        "Кликните на картинке для перехода на сайт поддержки"
                Case "False"
                    strMsg = "Ваша версия программы является текущей" & vbNewLine & vbNewLine & _
                        "Нет более новой версии"
                Case Else
                    frmPlease.Close()
                    frmPlease.Dispose()
                    ' TopMost is turned off while the message box is shown so that the box can
                    ' appear above this form, and it is restored afterwards.
                    Me.TopMost = False
                    Me.BringToFront()
                    MsgBox("Ошибка проверки наличия обновления: неполадки на интернет-сервере", _
                        MsgBoxStyle.Critical, )
                    Me.TopMost = True
                    Exit Sub
            End Select
            frmPlease.Close()
            frmPlease.Dispose()
            Me.TopMost = False
            Me.BringToFront()
            MsgBox(strMsg, MsgBoxStyle.Information, )
            Me.TopMost = True
            Exit Sub
        Catch ex As Exception
            frmPlease.Close()
            frmPlease.Dispose()
            Me.TopMost = False
            Me.BringToFront()
            MsgBox("Ошибка проверки наличия обновления" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, )
            Me.TopMost = True
            Exit Sub
        End Try
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Resetting both flags on each load stops a choice from an earlier showing from carrying
        ' over.
        blnInet = False
        blnMail = False
        Me.intOp = 0
        ' The form starts fully transparent, so Show displays nothing until the timer raises the
        ' opacity.
        Me.Opacity = Me.intOp / 100
        Me.Show()
        Application.DoEvents()
        Timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Opacity as a percentage. It is divided by 100 to fit the 0–1 range of Opacity.
    ''' </summary>
    Private intOp As Integer  '0-100

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Application.DoEvents()

        Select Case blnClosing
            Case False  'Открытие
                Me.Opacity = Me.intOp / 100
                Application.DoEvents()
                ' From 0, the values 0, 2, … 100 and then 102 are applied before this stops the
                ' timer, which takes 52 ticks and leaves intOp at 102.
                If Me.intOp > 100 Then
                    Me.Timer.Enabled = False
                    Exit Sub
                End If
                Me.intOp = Me.intOp + 2
            Case True  'Закрытие
                Me.Opacity = Me.intOp / 100
                Application.DoEvents()
                ' Even steps starting from an even value reach exactly 0, so the last tick applies
                ' zero opacity before the form closes.
                If Me.intOp < 1 Then
                    Me.Timer.Enabled = False
                    Me.Close()
                    Exit Sub
                End If
                Me.intOp = Me.intOp - 2
        End Select
    End Sub

End Class
