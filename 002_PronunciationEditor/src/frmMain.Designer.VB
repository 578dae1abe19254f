Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtText2 As System.Windows.Forms.TextBox
    Public WithEvents txtText As System.Windows.Forms.TextBox
    Public WithEvents SpeakItBtn As System.Windows.Forms.Button
    Public WithEvents TextField As System.Windows.Forms.TextBox
    Public WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents TypeCB As System.Windows.Forms.ComboBox
    Public WithEvents tbxPhonemes As System.Windows.Forms.TextBox
    Public WithEvents tbxSpelling As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents btnPrev As System.Windows.Forms.Button
    Public WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Public WithEvents btnAddAll As System.Windows.Forms.Button
    Public WithEvents btnRemoveAll As System.Windows.Forms.Button
    Public WithEvents btnDel As System.Windows.Forms.Button
    Public WithEvents btnExit As System.Windows.Forms.Button
    Public WithEvents btnAdd As System.Windows.Forms.Button
    Public WithEvents tbxType As System.Windows.Forms.TextBox
    Public WithEvents tbxLang As System.Windows.Forms.TextBox
    Friend WithEvents grpLangCode As System.Windows.Forms.GroupBox
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents tbxLangCode As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtText = New System.Windows.Forms.TextBox
        Me.SpeakItBtn = New System.Windows.Forms.Button
        Me.TextField = New System.Windows.Forms.TextBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.btnDel = New System.Windows.Forms.Button
        Me.TypeCB = New System.Windows.Forms.ComboBox
        Me.btnPrev = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblCount = New System.Windows.Forms.Label
        Me.btnAddAll = New System.Windows.Forms.Button
        Me.btnRemoveAll = New System.Windows.Forms.Button
        Me.txtText2 = New System.Windows.Forms.TextBox
        Me.tbxPhonemes = New System.Windows.Forms.TextBox
        Me.tbxSpelling = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbxLang = New System.Windows.Forms.TextBox
        Me.tbxType = New System.Windows.Forms.TextBox
        Me.Status = New System.Windows.Forms.StatusBar
        Me.grpLangCode = New System.Windows.Forms.GroupBox
        Me.tbxLangCode = New System.Windows.Forms.TextBox
        Me.grpLangCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtText
        '
        Me.txtText.AcceptsReturn = True
        Me.txtText.AutoSize = False
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtText.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtText.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText.Location = New System.Drawing.Point(16, 64)
        Me.txtText.MaxLength = 0
        Me.txtText.Name = "txtText"
        Me.txtText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtText.Size = New System.Drawing.Size(432, 28)
        Me.txtText.TabIndex = 1
        Me.txtText.Text = ""
        Me.txtText.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.txtText, "Input desired pronunciation here")
        '
        'SpeakItBtn
        '
        Me.SpeakItBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SpeakItBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.SpeakItBtn.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SpeakItBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SpeakItBtn.Location = New System.Drawing.Point(16, 112)
        Me.SpeakItBtn.Name = "SpeakItBtn"
        Me.SpeakItBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SpeakItBtn.Size = New System.Drawing.Size(145, 41)
        Me.SpeakItBtn.TabIndex = 3
        Me.SpeakItBtn.Text = "Convert"
        Me.ToolTip1.SetToolTip(Me.SpeakItBtn, "Convert word to phonemes")
        '
        'TextField
        '
        Me.TextField.AcceptsReturn = True
        Me.TextField.AutoSize = False
        Me.TextField.BackColor = System.Drawing.SystemColors.Window
        Me.TextField.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextField.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TextField.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextField.Location = New System.Drawing.Point(16, 16)
        Me.TextField.MaxLength = 0
        Me.TextField.Name = "TextField"
        Me.TextField.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextField.Size = New System.Drawing.Size(432, 28)
        Me.TextField.TabIndex = 0
        Me.TextField.Text = ""
        Me.TextField.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextField, "Input desired word here")
        '
        'btnAdd
        '
        Me.btnAdd.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAdd.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAdd.Location = New System.Drawing.Point(16, 168)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAdd.Size = New System.Drawing.Size(145, 41)
        Me.btnAdd.TabIndex = 6
        Me.btnAdd.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.btnAdd, "Add pronunciation")
        '
        'btnTest
        '
        Me.btnTest.BackColor = System.Drawing.SystemColors.Control
        Me.btnTest.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnTest.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnTest.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnTest.Location = New System.Drawing.Point(192, 112)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnTest.Size = New System.Drawing.Size(145, 41)
        Me.btnTest.TabIndex = 4
        Me.btnTest.Text = "Test"
        Me.ToolTip1.SetToolTip(Me.btnTest, "Test pronunciation")
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.SystemColors.Control
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnExit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnExit.Location = New System.Drawing.Point(368, 112)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnExit.Size = New System.Drawing.Size(145, 41)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "Exit"
        Me.ToolTip1.SetToolTip(Me.btnExit, "Quit program")
        '
        'btnDel
        '
        Me.btnDel.BackColor = System.Drawing.SystemColors.Control
        Me.btnDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDel.Location = New System.Drawing.Point(368, 168)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDel.Size = New System.Drawing.Size(145, 41)
        Me.btnDel.TabIndex = 7
        Me.btnDel.Text = "Remove"
        Me.ToolTip1.SetToolTip(Me.btnDel, "Remove pronunciation")
        '
        'TypeCB
        '
        Me.TypeCB.Items.AddRange(New Object() {"Unknown", "Function", "Interjection", "Modifier", "Noun", "Verb"})
        Me.TypeCB.Location = New System.Drawing.Point(192, 176)
        Me.TypeCB.Name = "TypeCB"
        Me.TypeCB.Size = New System.Drawing.Size(144, 22)
        Me.TypeCB.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.TypeCB, "Type of word")
        '
        'btnPrev
        '
        Me.btnPrev.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrev.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnPrev.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnPrev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnPrev.Location = New System.Drawing.Point(16, 232)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnPrev.Size = New System.Drawing.Size(72, 72)
        Me.btnPrev.TabIndex = 14
        Me.btnPrev.Text = "Prev"
        Me.ToolTip1.SetToolTip(Me.btnPrev, "Previous word in the database")
        '
        'btnNext
        '
        Me.btnNext.BackColor = System.Drawing.SystemColors.Control
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnNext.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnNext.Location = New System.Drawing.Point(440, 232)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnNext.Size = New System.Drawing.Size(72, 72)
        Me.btnNext.TabIndex = 15
        Me.btnNext.Text = "Next"
        Me.ToolTip1.SetToolTip(Me.btnNext, "Next word in the database")
        '
        'lblCount
        '
        Me.lblCount.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblCount.Location = New System.Drawing.Point(209, 320)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(112, 24)
        Me.lblCount.TabIndex = 16
        Me.lblCount.Text = "0 of 0"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.lblCount, "Counter")
        '
        'btnAddAll
        '
        Me.btnAddAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnAddAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnAddAll.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnAddAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnAddAll.Location = New System.Drawing.Point(16, 312)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnAddAll.Size = New System.Drawing.Size(145, 41)
        Me.btnAddAll.TabIndex = 17
        Me.btnAddAll.Text = "Add all"
        Me.ToolTip1.SetToolTip(Me.btnAddAll, "Add pronunciation of all words in the database")
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnRemoveAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnRemoveAll.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnRemoveAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRemoveAll.Location = New System.Drawing.Point(368, 312)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnRemoveAll.Size = New System.Drawing.Size(145, 41)
        Me.btnRemoveAll.TabIndex = 18
        Me.btnRemoveAll.Text = "Remove all"
        Me.ToolTip1.SetToolTip(Me.btnRemoveAll, "Remove pronunciation of all words in the database")
        '
        'txtText2
        '
        Me.txtText2.AcceptsReturn = True
        Me.txtText2.AutoSize = False
        Me.txtText2.BackColor = System.Drawing.SystemColors.Window
        Me.txtText2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtText2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtText2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtText2.Location = New System.Drawing.Point(528, 168)
        Me.txtText2.MaxLength = 0
        Me.txtText2.Name = "txtText2"
        Me.txtText2.ReadOnly = True
        Me.txtText2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtText2.Size = New System.Drawing.Size(497, 33)
        Me.txtText2.TabIndex = 2
        Me.txtText2.Text = ""
        Me.txtText2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtText2.Visible = False
        '
        'tbxPhonemes
        '
        Me.tbxPhonemes.AcceptsReturn = True
        Me.tbxPhonemes.AutoSize = False
        Me.tbxPhonemes.BackColor = System.Drawing.SystemColors.Window
        Me.tbxPhonemes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbxPhonemes.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbxPhonemes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxPhonemes.Location = New System.Drawing.Point(104, 272)
        Me.tbxPhonemes.MaxLength = 0
        Me.tbxPhonemes.Name = "tbxPhonemes"
        Me.tbxPhonemes.ReadOnly = True
        Me.tbxPhonemes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbxPhonemes.Size = New System.Drawing.Size(216, 28)
        Me.tbxPhonemes.TabIndex = 10
        Me.tbxPhonemes.TabStop = False
        Me.tbxPhonemes.Text = ""
        '
        'tbxSpelling
        '
        Me.tbxSpelling.AcceptsReturn = True
        Me.tbxSpelling.AutoSize = False
        Me.tbxSpelling.BackColor = System.Drawing.SystemColors.Window
        Me.tbxSpelling.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbxSpelling.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbxSpelling.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxSpelling.Location = New System.Drawing.Point(104, 232)
        Me.tbxSpelling.MaxLength = 0
        Me.tbxSpelling.Name = "tbxSpelling"
        Me.tbxSpelling.ReadOnly = True
        Me.tbxSpelling.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbxSpelling.Size = New System.Drawing.Size(216, 28)
        Me.tbxSpelling.TabIndex = 9
        Me.tbxSpelling.TabStop = False
        Me.tbxSpelling.Text = ""
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 3)
        Me.Label1.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(352, 159)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 3)
        Me.Label2.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(352, 159)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 60)
        Me.Label3.TabIndex = 13
        '
        'tbxLang
        '
        Me.tbxLang.AcceptsReturn = True
        Me.tbxLang.AutoSize = False
        Me.tbxLang.BackColor = System.Drawing.SystemColors.Window
        Me.tbxLang.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbxLang.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbxLang.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxLang.Location = New System.Drawing.Point(336, 272)
        Me.tbxLang.MaxLength = 0
        Me.tbxLang.Name = "tbxLang"
        Me.tbxLang.ReadOnly = True
        Me.tbxLang.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbxLang.Size = New System.Drawing.Size(87, 28)
        Me.tbxLang.TabIndex = 20
        Me.tbxLang.TabStop = False
        Me.tbxLang.Text = ""
        '
        'tbxType
        '
        Me.tbxType.AcceptsReturn = True
        Me.tbxType.AutoSize = False
        Me.tbxType.BackColor = System.Drawing.SystemColors.Window
        Me.tbxType.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbxType.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbxType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tbxType.Location = New System.Drawing.Point(336, 232)
        Me.tbxType.MaxLength = 0
        Me.tbxType.Name = "tbxType"
        Me.tbxType.ReadOnly = True
        Me.tbxType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tbxType.Size = New System.Drawing.Size(87, 28)
        Me.tbxType.TabIndex = 19
        Me.tbxType.TabStop = False
        Me.tbxType.Text = ""
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Status.Location = New System.Drawing.Point(0, 368)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(530, 16)
        Me.Status.TabIndex = 21
        '
        'grpLangCode
        '
        Me.grpLangCode.Controls.Add(Me.tbxLangCode)
        Me.grpLangCode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpLangCode.Location = New System.Drawing.Point(456, 8)
        Me.grpLangCode.Name = "grpLangCode"
        Me.grpLangCode.Size = New System.Drawing.Size(64, 88)
        Me.grpLangCode.TabIndex = 22
        Me.grpLangCode.TabStop = False
        Me.grpLangCode.Text = "Lang. code"
        '
        'tbxLangCode
        '
        Me.tbxLangCode.AutoSize = False
        Me.tbxLangCode.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tbxLangCode.Location = New System.Drawing.Point(7, 34)
        Me.tbxLangCode.Name = "tbxLangCode"
        Me.tbxLangCode.Size = New System.Drawing.Size(48, 24)
        Me.tbxLangCode.TabIndex = 0
        Me.tbxLangCode.Text = "1033"
        Me.tbxLangCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(530, 384)
        Me.Controls.Add(Me.grpLangCode)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.tbxLang)
        Me.Controls.Add(Me.tbxType)
        Me.Controls.Add(Me.tbxPhonemes)
        Me.Controls.Add(Me.tbxSpelling)
        Me.Controls.Add(Me.txtText2)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.TextField)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnAddAll)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TypeCB)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.SpeakItBtn)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " PronunciationEditor"
        Me.grpLangCode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
