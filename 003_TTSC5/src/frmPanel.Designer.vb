Partial Class frmPanel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents tmrBaloon As System.Windows.Forms.Timer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents niInform As System.Windows.Forms.NotifyIcon

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnSayAll As System.Windows.Forms.Button
    Friend WithEvents btnSaySel As System.Windows.Forms.Button
    Friend WithEvents btnSkip As System.Windows.Forms.Button
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnSettings As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Private WithEvents Tip As System.Windows.Forms.ToolTip
    Friend WithEvents grpSAPI As System.Windows.Forms.GroupBox
    Friend WithEvents rbSAPI4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbSAPI5 As System.Windows.Forms.RadioButton
    Friend WithEvents cbSAPI4 As System.Windows.Forms.ComboBox
    Friend WithEvents cbSAPI5 As System.Windows.Forms.ComboBox
    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents cbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents trbRate As System.Windows.Forms.TrackBar
    Friend WithEvents lblVolume As System.Windows.Forms.Label
    Friend WithEvents trbVolume As System.Windows.Forms.TrackBar
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents cbOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblVerticalLine As System.Windows.Forms.Label
    Friend WithEvents chkKeepTrack As System.Windows.Forms.CheckBox
    Friend WithEvents chkFromCursor As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoScroll As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowXML As System.Windows.Forms.CheckBox
    Friend WithEvents chkSayPunc As System.Windows.Forms.CheckBox
    Friend WithEvents lblSkipSent As System.Windows.Forms.Label
    Friend WithEvents nudSkipSent As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHorizontalLine As System.Windows.Forms.Label
    Friend WithEvents btnToTray As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Private WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents btnAbout As System.Windows.Forms.Button
    Friend WithEvents btnSaveToWave As System.Windows.Forms.Button
    Private WithEvents Starter As System.Windows.Forms.Timer
    Private WithEvents SaveSelToWav As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tbxVolume As System.Windows.Forms.TextBox
    Friend WithEvents tbxRate As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkBookmarks As System.Windows.Forms.CheckBox
    Friend WithEvents lblSplash As System.Windows.Forms.Label
    Friend WithEvents pbxSayAll As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSaySel As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSkip As System.Windows.Forms.PictureBox
    Friend WithEvents pbxPause As System.Windows.Forms.PictureBox
    Friend WithEvents pbxStop As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSettings As System.Windows.Forms.PictureBox
    Friend WithEvents pbxQuit As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbSkins As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPanel))
        Me.btnSayAll = New System.Windows.Forms.Button
        Me.btnSaySel = New System.Windows.Forms.Button
        Me.btnSkip = New System.Windows.Forms.Button
        Me.btnPause = New System.Windows.Forms.Button
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnSettings = New System.Windows.Forms.Button
        Me.btnQuit = New System.Windows.Forms.Button
        Me.Tip = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbSAPI4 = New System.Windows.Forms.RadioButton
        Me.rbSAPI5 = New System.Windows.Forms.RadioButton
        Me.cbSAPI4 = New System.Windows.Forms.ComboBox
        Me.cbSAPI5 = New System.Windows.Forms.ComboBox
        Me.lblFormat = New System.Windows.Forms.Label
        Me.cbFormat = New System.Windows.Forms.ComboBox
        Me.lblRate = New System.Windows.Forms.Label
        Me.trbRate = New System.Windows.Forms.TrackBar
        Me.lblVolume = New System.Windows.Forms.Label
        Me.trbVolume = New System.Windows.Forms.TrackBar
        Me.lblOutput = New System.Windows.Forms.Label
        Me.cbOutput = New System.Windows.Forms.ComboBox
        Me.chkKeepTrack = New System.Windows.Forms.CheckBox
        Me.chkFromCursor = New System.Windows.Forms.CheckBox
        Me.chkAutoScroll = New System.Windows.Forms.CheckBox
        Me.chkAllowXML = New System.Windows.Forms.CheckBox
        Me.chkSayPunc = New System.Windows.Forms.CheckBox
        Me.lblSkipSent = New System.Windows.Forms.Label
        Me.nudSkipSent = New System.Windows.Forms.NumericUpDown
        Me.btnSaveToWave = New System.Windows.Forms.Button
        Me.btnToTray = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnAbout = New System.Windows.Forms.Button
        Me.tbxRate = New System.Windows.Forms.TextBox
        Me.tbxVolume = New System.Windows.Forms.TextBox
        Me.chkAutoStart = New System.Windows.Forms.CheckBox
        Me.chkBookmarks = New System.Windows.Forms.CheckBox
        Me.lblSplash = New System.Windows.Forms.Label
        Me.cbSkins = New System.Windows.Forms.ComboBox
        Me.grpSAPI = New System.Windows.Forms.GroupBox
        Me.lblVerticalLine = New System.Windows.Forms.Label
        Me.lblHorizontalLine = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pbxSayAll = New System.Windows.Forms.PictureBox
        Me.pbxSaySel = New System.Windows.Forms.PictureBox
        Me.pbxSkip = New System.Windows.Forms.PictureBox
        Me.pbxPause = New System.Windows.Forms.PictureBox
        Me.pbxStop = New System.Windows.Forms.PictureBox
        Me.pbxSettings = New System.Windows.Forms.PictureBox
        Me.pbxQuit = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Starter = New System.Windows.Forms.Timer(Me.components)
        Me.SaveSelToWav = New System.Windows.Forms.SaveFileDialog
        Me.niInform = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.tmrBaloon = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.trbRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSkipSent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSAPI.SuspendLayout()
        CType(Me.pbxSayAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxSaySel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxSkip, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPause, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxStop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxSettings, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxQuit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSayAll
        '
        resources.ApplyResources(Me.btnSayAll, "btnSayAll")
        Me.btnSayAll.Name = "btnSayAll"
        Me.Tip.SetToolTip(Me.btnSayAll, resources.GetString("btnSayAll.ToolTip"))
        '
        'btnSaySel
        '
        resources.ApplyResources(Me.btnSaySel, "btnSaySel")
        Me.btnSaySel.Name = "btnSaySel"
        Me.Tip.SetToolTip(Me.btnSaySel, resources.GetString("btnSaySel.ToolTip"))
        '
        'btnSkip
        '
        resources.ApplyResources(Me.btnSkip, "btnSkip")
        Me.btnSkip.Name = "btnSkip"
        Me.Tip.SetToolTip(Me.btnSkip, resources.GetString("btnSkip.ToolTip"))
        '
        'btnPause
        '
        resources.ApplyResources(Me.btnPause, "btnPause")
        Me.btnPause.Name = "btnPause"
        Me.Tip.SetToolTip(Me.btnPause, resources.GetString("btnPause.ToolTip"))
        '
        'btnStop
        '
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.Name = "btnStop"
        Me.Tip.SetToolTip(Me.btnStop, resources.GetString("btnStop.ToolTip"))
        '
        'btnSettings
        '
        resources.ApplyResources(Me.btnSettings, "btnSettings")
        Me.btnSettings.Name = "btnSettings"
        Me.Tip.SetToolTip(Me.btnSettings, resources.GetString("btnSettings.ToolTip"))
        '
        'btnQuit
        '
        resources.ApplyResources(Me.btnQuit, "btnQuit")
        Me.btnQuit.Name = "btnQuit"
        Me.Tip.SetToolTip(Me.btnQuit, resources.GetString("btnQuit.ToolTip"))
        '
        'Tip
        '
        resources.ApplyResources(Me.Tip, "Tip")
        '
        'rbSAPI4
        '
        resources.ApplyResources(Me.rbSAPI4, "rbSAPI4")
        Me.rbSAPI4.Name = "rbSAPI4"
        Me.Tip.SetToolTip(Me.rbSAPI4, resources.GetString("rbSAPI4.ToolTip"))
        '
        'rbSAPI5
        '
        resources.ApplyResources(Me.rbSAPI5, "rbSAPI5")
        Me.rbSAPI5.Checked = True
        Me.rbSAPI5.Name = "rbSAPI5"
        Me.rbSAPI5.TabStop = True
        Me.Tip.SetToolTip(Me.rbSAPI5, resources.GetString("rbSAPI5.ToolTip"))
        '
        'cbSAPI4
        '
        resources.ApplyResources(Me.cbSAPI4, "cbSAPI4")
        Me.cbSAPI4.Name = "cbSAPI4"
        Me.Tip.SetToolTip(Me.cbSAPI4, resources.GetString("cbSAPI4.ToolTip"))
        '
        'cbSAPI5
        '
        resources.ApplyResources(Me.cbSAPI5, "cbSAPI5")
        Me.cbSAPI5.Name = "cbSAPI5"
        Me.Tip.SetToolTip(Me.cbSAPI5, resources.GetString("cbSAPI5.ToolTip"))
        '
        'lblFormat
        '
        resources.ApplyResources(Me.lblFormat, "lblFormat")
        Me.lblFormat.BackColor = System.Drawing.Color.Transparent
        Me.lblFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFormat.Name = "lblFormat"
        Me.Tip.SetToolTip(Me.lblFormat, resources.GetString("lblFormat.ToolTip"))
        '
        'cbFormat
        '
        resources.ApplyResources(Me.cbFormat, "cbFormat")
        Me.cbFormat.Name = "cbFormat"
        Me.Tip.SetToolTip(Me.cbFormat, resources.GetString("cbFormat.ToolTip"))
        '
        'lblRate
        '
        resources.ApplyResources(Me.lblRate, "lblRate")
        Me.lblRate.BackColor = System.Drawing.Color.Transparent
        Me.lblRate.Name = "lblRate"
        Me.Tip.SetToolTip(Me.lblRate, resources.GetString("lblRate.ToolTip"))
        '
        'trbRate
        '
        resources.ApplyResources(Me.trbRate, "trbRate")
        Me.trbRate.Minimum = -10
        Me.trbRate.Name = "trbRate"
        Me.Tip.SetToolTip(Me.trbRate, resources.GetString("trbRate.ToolTip"))
        '
        'lblVolume
        '
        resources.ApplyResources(Me.lblVolume, "lblVolume")
        Me.lblVolume.BackColor = System.Drawing.Color.Transparent
        Me.lblVolume.Name = "lblVolume"
        Me.Tip.SetToolTip(Me.lblVolume, resources.GetString("lblVolume.ToolTip"))
        '
        'trbVolume
        '
        resources.ApplyResources(Me.trbVolume, "trbVolume")
        Me.trbVolume.Maximum = 100
        Me.trbVolume.Name = "trbVolume"
        Me.trbVolume.SmallChange = 5
        Me.trbVolume.TickFrequency = 5
        Me.Tip.SetToolTip(Me.trbVolume, resources.GetString("trbVolume.ToolTip"))
        Me.trbVolume.Value = 100
        '
        'lblOutput
        '
        resources.ApplyResources(Me.lblOutput, "lblOutput")
        Me.lblOutput.BackColor = System.Drawing.Color.Transparent
        Me.lblOutput.Name = "lblOutput"
        Me.Tip.SetToolTip(Me.lblOutput, resources.GetString("lblOutput.ToolTip"))
        '
        'cbOutput
        '
        resources.ApplyResources(Me.cbOutput, "cbOutput")
        Me.cbOutput.Name = "cbOutput"
        Me.Tip.SetToolTip(Me.cbOutput, resources.GetString("cbOutput.ToolTip"))
        '
        'chkKeepTrack
        '
        Me.chkKeepTrack.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkKeepTrack, "chkKeepTrack")
        Me.chkKeepTrack.Name = "chkKeepTrack"
        Me.Tip.SetToolTip(Me.chkKeepTrack, resources.GetString("chkKeepTrack.ToolTip"))
        Me.chkKeepTrack.UseVisualStyleBackColor = False
        '
        'chkFromCursor
        '
        Me.chkFromCursor.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkFromCursor, "chkFromCursor")
        Me.chkFromCursor.Name = "chkFromCursor"
        Me.Tip.SetToolTip(Me.chkFromCursor, resources.GetString("chkFromCursor.ToolTip"))
        Me.chkFromCursor.UseVisualStyleBackColor = False
        '
        'chkAutoScroll
        '
        Me.chkAutoScroll.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkAutoScroll, "chkAutoScroll")
        Me.chkAutoScroll.Name = "chkAutoScroll"
        Me.Tip.SetToolTip(Me.chkAutoScroll, resources.GetString("chkAutoScroll.ToolTip"))
        Me.chkAutoScroll.UseVisualStyleBackColor = False
        '
        'chkAllowXML
        '
        Me.chkAllowXML.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkAllowXML, "chkAllowXML")
        Me.chkAllowXML.Name = "chkAllowXML"
        Me.Tip.SetToolTip(Me.chkAllowXML, resources.GetString("chkAllowXML.ToolTip"))
        Me.chkAllowXML.UseVisualStyleBackColor = False
        '
        'chkSayPunc
        '
        Me.chkSayPunc.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkSayPunc, "chkSayPunc")
        Me.chkSayPunc.Name = "chkSayPunc"
        Me.Tip.SetToolTip(Me.chkSayPunc, resources.GetString("chkSayPunc.ToolTip"))
        Me.chkSayPunc.UseVisualStyleBackColor = False
        '
        'lblSkipSent
        '
        resources.ApplyResources(Me.lblSkipSent, "lblSkipSent")
        Me.lblSkipSent.BackColor = System.Drawing.Color.Transparent
        Me.lblSkipSent.Name = "lblSkipSent"
        Me.Tip.SetToolTip(Me.lblSkipSent, resources.GetString("lblSkipSent.ToolTip"))
        '
        'nudSkipSent
        '
        resources.ApplyResources(Me.nudSkipSent, "nudSkipSent")
        Me.nudSkipSent.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSkipSent.Name = "nudSkipSent"
        Me.Tip.SetToolTip(Me.nudSkipSent, resources.GetString("nudSkipSent.ToolTip"))
        Me.nudSkipSent.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnSaveToWave
        '
        resources.ApplyResources(Me.btnSaveToWave, "btnSaveToWave")
        Me.btnSaveToWave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnSaveToWave.Name = "btnSaveToWave"
        Me.Tip.SetToolTip(Me.btnSaveToWave, resources.GetString("btnSaveToWave.ToolTip"))
        '
        'btnToTray
        '
        resources.ApplyResources(Me.btnToTray, "btnToTray")
        Me.btnToTray.Name = "btnToTray"
        Me.btnToTray.Tag = ""
        Me.Tip.SetToolTip(Me.btnToTray, resources.GetString("btnToTray.ToolTip"))
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        Me.Tip.SetToolTip(Me.btnHelp, resources.GetString("btnHelp.ToolTip"))
        '
        'btnAbout
        '
        resources.ApplyResources(Me.btnAbout, "btnAbout")
        Me.btnAbout.Name = "btnAbout"
        Me.Tip.SetToolTip(Me.btnAbout, resources.GetString("btnAbout.ToolTip"))
        '
        'tbxRate
        '
        Me.tbxRate.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.tbxRate, "tbxRate")
        Me.tbxRate.Name = "tbxRate"
        Me.tbxRate.ReadOnly = True
        Me.tbxRate.TabStop = False
        Me.Tip.SetToolTip(Me.tbxRate, resources.GetString("tbxRate.ToolTip"))
        '
        'tbxVolume
        '
        Me.tbxVolume.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.tbxVolume, "tbxVolume")
        Me.tbxVolume.Name = "tbxVolume"
        Me.tbxVolume.ReadOnly = True
        Me.tbxVolume.TabStop = False
        Me.Tip.SetToolTip(Me.tbxVolume, resources.GetString("tbxVolume.ToolTip"))
        '
        'chkAutoStart
        '
        Me.chkAutoStart.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkAutoStart, "chkAutoStart")
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.Tip.SetToolTip(Me.chkAutoStart, resources.GetString("chkAutoStart.ToolTip"))
        Me.chkAutoStart.UseVisualStyleBackColor = False
        '
        'chkBookmarks
        '
        Me.chkBookmarks.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.chkBookmarks, "chkBookmarks")
        Me.chkBookmarks.Name = "chkBookmarks"
        Me.Tip.SetToolTip(Me.chkBookmarks, resources.GetString("chkBookmarks.ToolTip"))
        Me.chkBookmarks.UseVisualStyleBackColor = False
        '
        'lblSplash
        '
        resources.ApplyResources(Me.lblSplash, "lblSplash")
        Me.lblSplash.Name = "lblSplash"
        Me.Tip.SetToolTip(Me.lblSplash, resources.GetString("lblSplash.ToolTip"))
        '
        'cbSkins
        '
        resources.ApplyResources(Me.cbSkins, "cbSkins")
        Me.cbSkins.Name = "cbSkins"
        Me.Tip.SetToolTip(Me.cbSkins, resources.GetString("cbSkins.ToolTip"))
        '
        'grpSAPI
        '
        Me.grpSAPI.BackColor = System.Drawing.SystemColors.Control
        Me.grpSAPI.Controls.Add(Me.rbSAPI4)
        Me.grpSAPI.Controls.Add(Me.rbSAPI5)
        Me.grpSAPI.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.grpSAPI, "grpSAPI")
        Me.grpSAPI.Name = "grpSAPI"
        Me.grpSAPI.TabStop = False
        '
        'lblVerticalLine
        '
        Me.lblVerticalLine.BackColor = System.Drawing.Color.Silver
        Me.lblVerticalLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVerticalLine.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblVerticalLine, "lblVerticalLine")
        Me.lblVerticalLine.Name = "lblVerticalLine"
        '
        'lblHorizontalLine
        '
        Me.lblHorizontalLine.BackColor = System.Drawing.Color.Silver
        Me.lblHorizontalLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHorizontalLine.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.lblHorizontalLine, "lblHorizontalLine")
        Me.lblHorizontalLine.Name = "lblHorizontalLine"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Silver
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Silver
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'pbxSayAll
        '
        Me.pbxSayAll.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxSayAll, "pbxSayAll")
        Me.pbxSayAll.Name = "pbxSayAll"
        Me.pbxSayAll.TabStop = False
        '
        'pbxSaySel
        '
        Me.pbxSaySel.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxSaySel, "pbxSaySel")
        Me.pbxSaySel.Name = "pbxSaySel"
        Me.pbxSaySel.TabStop = False
        '
        'pbxSkip
        '
        Me.pbxSkip.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxSkip, "pbxSkip")
        Me.pbxSkip.Name = "pbxSkip"
        Me.pbxSkip.TabStop = False
        '
        'pbxPause
        '
        Me.pbxPause.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxPause, "pbxPause")
        Me.pbxPause.Name = "pbxPause"
        Me.pbxPause.TabStop = False
        '
        'pbxStop
        '
        Me.pbxStop.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxStop, "pbxStop")
        Me.pbxStop.Name = "pbxStop"
        Me.pbxStop.TabStop = False
        '
        'pbxSettings
        '
        Me.pbxSettings.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxSettings, "pbxSettings")
        Me.pbxSettings.Name = "pbxSettings"
        Me.pbxSettings.TabStop = False
        '
        'pbxQuit
        '
        Me.pbxQuit.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pbxQuit, "pbxQuit")
        Me.pbxQuit.Name = "pbxQuit"
        Me.pbxQuit.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Silver
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'NotifyIcon
        '
        resources.ApplyResources(Me.NotifyIcon, "NotifyIcon")
        '
        'niInform
        '
        Me.niInform.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        resources.ApplyResources(Me.niInform, "niInform")
        '
        'tmrBaloon
        '
        Me.tmrBaloon.Interval = 5000
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Silver
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'frmPanel
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbSkins)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pbxQuit)
        Me.Controls.Add(Me.pbxSettings)
        Me.Controls.Add(Me.pbxStop)
        Me.Controls.Add(Me.pbxPause)
        Me.Controls.Add(Me.pbxSkip)
        Me.Controls.Add(Me.pbxSaySel)
        Me.Controls.Add(Me.pbxSayAll)
        Me.Controls.Add(Me.lblSplash)
        Me.Controls.Add(Me.chkBookmarks)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkAutoStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbxVolume)
        Me.Controls.Add(Me.tbxRate)
        Me.Controls.Add(Me.lblSkipSent)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblVolume)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.lblFormat)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnToTray)
        Me.Controls.Add(Me.btnSaveToWave)
        Me.Controls.Add(Me.lblHorizontalLine)
        Me.Controls.Add(Me.nudSkipSent)
        Me.Controls.Add(Me.chkSayPunc)
        Me.Controls.Add(Me.chkAllowXML)
        Me.Controls.Add(Me.chkAutoScroll)
        Me.Controls.Add(Me.chkFromCursor)
        Me.Controls.Add(Me.chkKeepTrack)
        Me.Controls.Add(Me.lblVerticalLine)
        Me.Controls.Add(Me.cbOutput)
        Me.Controls.Add(Me.trbVolume)
        Me.Controls.Add(Me.trbRate)
        Me.Controls.Add(Me.cbFormat)
        Me.Controls.Add(Me.cbSAPI5)
        Me.Controls.Add(Me.cbSAPI4)
        Me.Controls.Add(Me.grpSAPI)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSettings)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnPause)
        Me.Controls.Add(Me.btnSkip)
        Me.Controls.Add(Me.btnSaySel)
        Me.Controls.Add(Me.btnSayAll)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPanel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        CType(Me.trbRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbVolume, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSkipSent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSAPI.ResumeLayout(False)
        CType(Me.pbxSayAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxSaySel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxSkip, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPause, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxStop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxSettings, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxQuit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
