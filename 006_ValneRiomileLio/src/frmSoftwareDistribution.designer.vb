<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSoftwareDistribution
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSoftwareDistribution))
    Me.btnRun = New System.Windows.Forms.Button
    Me.btnNext = New System.Windows.Forms.Button
    Me.btnBack = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
    Me.WizardTabControl1 = New WizardTabControl
    Me.TabPage1 = New System.Windows.Forms.TabPage
    Me.lblP1Intro = New System.Windows.Forms.Label
    Me.chkAgree = New System.Windows.Forms.CheckBox
    Me.TabPage2 = New System.Windows.Forms.TabPage
    Me.btnP2Browse = New System.Windows.Forms.Button
    Me.txtP2SelectedFolder = New System.Windows.Forms.TextBox
    Me.lblP2SelectFolder = New System.Windows.Forms.Label
    Me.lblP2Intro = New System.Windows.Forms.Label
    Me.TabPage3 = New System.Windows.Forms.TabPage
    Me.btnP3Select = New System.Windows.Forms.Button
    Me.btnP3Deselect = New System.Windows.Forms.Button
    Me.lblP3Intro = New System.Windows.Forms.Label
    Me.chlbP3Files = New System.Windows.Forms.CheckedListBox
    Me.TabPage4 = New System.Windows.Forms.TabPage
    Me.chlbP4SelectedPlayers = New System.Windows.Forms.CheckedListBox
    Me.btnP4Select = New System.Windows.Forms.Button
    Me.btnP4Deselect = New System.Windows.Forms.Button
    Me.lblP4Intro = New System.Windows.Forms.Label
    Me.TabPage5 = New System.Windows.Forms.TabPage
    Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
    Me.DataGridView1 = New System.Windows.Forms.DataGridView
    Me.lblP5Intro = New System.Windows.Forms.Label
    Me.WizardTabControl1.SuspendLayout()
    Me.TabPage1.SuspendLayout()
    Me.TabPage2.SuspendLayout()
    Me.TabPage3.SuspendLayout()
    Me.TabPage4.SuspendLayout()
    Me.TabPage5.SuspendLayout()
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'btnRun
    '
    Me.btnRun.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnRun.Location = New System.Drawing.Point(481, 329)
    Me.btnRun.Name = "btnRun"
    Me.btnRun.Size = New System.Drawing.Size(87, 27)
    Me.btnRun.TabIndex = 5
    Me.btnRun.Text = "Distribute"
    Me.btnRun.UseVisualStyleBackColor = True
    '
    'btnNext
    '
    Me.btnNext.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnNext.Location = New System.Drawing.Point(386, 329)
    Me.btnNext.Name = "btnNext"
    Me.btnNext.Size = New System.Drawing.Size(87, 27)
    Me.btnNext.TabIndex = 4
    Me.btnNext.Text = "Next"
    Me.btnNext.UseVisualStyleBackColor = True
    '
    'btnBack
    '
    Me.btnBack.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnBack.Location = New System.Drawing.Point(292, 329)
    Me.btnBack.Name = "btnBack"
    Me.btnBack.Size = New System.Drawing.Size(87, 27)
    Me.btnBack.TabIndex = 3
    Me.btnBack.Text = "Back"
    Me.btnBack.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnCancel.Location = New System.Drawing.Point(14, 329)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(87, 27)
    Me.btnCancel.TabIndex = 2
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'BackgroundWorker1
    '
    Me.BackgroundWorker1.WorkerSupportsCancellation = True
    '
    'WizardTabControl1
    '
    Me.WizardTabControl1.Controls.Add(Me.TabPage1)
    Me.WizardTabControl1.Controls.Add(Me.TabPage2)
    Me.WizardTabControl1.Controls.Add(Me.TabPage3)
    Me.WizardTabControl1.Controls.Add(Me.TabPage4)
    Me.WizardTabControl1.Controls.Add(Me.TabPage5)
    Me.WizardTabControl1.HideTabs = True
    Me.WizardTabControl1.Location = New System.Drawing.Point(14, 15)
    Me.WizardTabControl1.Multiline = True
    Me.WizardTabControl1.Name = "WizardTabControl1"
    Me.WizardTabControl1.SelectedIndex = 0
    Me.WizardTabControl1.Size = New System.Drawing.Size(573, 307)
    Me.WizardTabControl1.TabIndex = 1
    '
    'TabPage1
    '
    Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
    Me.TabPage1.Controls.Add(Me.lblP1Intro)
    Me.TabPage1.Controls.Add(Me.chkAgree)
    Me.TabPage1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.TabPage1.Location = New System.Drawing.Point(0, 0)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage1.Size = New System.Drawing.Size(573, 307)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "TabPage1"
    '
    'lblP1Intro
    '
    Me.lblP1Intro.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.lblP1Intro.Location = New System.Drawing.Point(0, 7)
    Me.lblP1Intro.Name = "lblP1Intro"
    Me.lblP1Intro.Size = New System.Drawing.Size(548, 263)
    Me.lblP1Intro.TabIndex = 14
    Me.lblP1Intro.Text = "Label1"
    '
    'chkAgree
    '
    Me.chkAgree.AutoSize = True
    Me.chkAgree.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chkAgree.Location = New System.Drawing.Point(0, 282)
    Me.chkAgree.Name = "chkAgree"
    Me.chkAgree.Size = New System.Drawing.Size(84, 19)
    Me.chkAgree.TabIndex = 13
    Me.chkAgree.Text = "CheckBox1"
    Me.chkAgree.UseVisualStyleBackColor = True
    '
    'TabPage2
    '
    Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
    Me.TabPage2.Controls.Add(Me.btnP2Browse)
    Me.TabPage2.Controls.Add(Me.txtP2SelectedFolder)
    Me.TabPage2.Controls.Add(Me.lblP2SelectFolder)
    Me.TabPage2.Controls.Add(Me.lblP2Intro)
    Me.TabPage2.Location = New System.Drawing.Point(0, 0)
    Me.TabPage2.Name = "TabPage2"
    Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage2.Size = New System.Drawing.Size(573, 307)
    Me.TabPage2.TabIndex = 1
    Me.TabPage2.Text = "TabPage2"
    '
    'btnP2Browse
    '
    Me.btnP2Browse.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnP2Browse.Location = New System.Drawing.Point(467, 44)
    Me.btnP2Browse.Name = "btnP2Browse"
    Me.btnP2Browse.Size = New System.Drawing.Size(87, 27)
    Me.btnP2Browse.TabIndex = 8
    Me.btnP2Browse.Text = "Browse"
    Me.btnP2Browse.UseVisualStyleBackColor = True
    '
    'txtP2SelectedFolder
    '
    Me.txtP2SelectedFolder.Location = New System.Drawing.Point(131, 46)
    Me.txtP2SelectedFolder.Name = "txtP2SelectedFolder"
    Me.txtP2SelectedFolder.Size = New System.Drawing.Size(328, 23)
    Me.txtP2SelectedFolder.TabIndex = 2
    '
    'lblP2SelectFolder
    '
    Me.lblP2SelectFolder.Location = New System.Drawing.Point(0, 50)
    Me.lblP2SelectFolder.Name = "lblP2SelectFolder"
    Me.lblP2SelectFolder.Size = New System.Drawing.Size(117, 24)
    Me.lblP2SelectFolder.TabIndex = 1
    Me.lblP2SelectFolder.Text = "Label1"
    '
    'lblP2Intro
    '
    Me.lblP2Intro.Location = New System.Drawing.Point(0, 7)
    Me.lblP2Intro.Name = "lblP2Intro"
    Me.lblP2Intro.Size = New System.Drawing.Size(542, 20)
    Me.lblP2Intro.TabIndex = 0
    Me.lblP2Intro.Text = "lblP2Intro"
    '
    'TabPage3
    '
    Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
    Me.TabPage3.Controls.Add(Me.btnP3Select)
    Me.TabPage3.Controls.Add(Me.btnP3Deselect)
    Me.TabPage3.Controls.Add(Me.lblP3Intro)
    Me.TabPage3.Controls.Add(Me.chlbP3Files)
    Me.TabPage3.Location = New System.Drawing.Point(0, 0)
    Me.TabPage3.Name = "TabPage3"
    Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage3.Size = New System.Drawing.Size(573, 307)
    Me.TabPage3.TabIndex = 2
    Me.TabPage3.Text = "TabPage3"
    '
    'btnP3Select
    '
    Me.btnP3Select.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnP3Select.Location = New System.Drawing.Point(372, 271)
    Me.btnP3Select.Name = "btnP3Select"
    Me.btnP3Select.Size = New System.Drawing.Size(87, 27)
    Me.btnP3Select.TabIndex = 9
    Me.btnP3Select.Text = "Select all"
    Me.btnP3Select.UseVisualStyleBackColor = True
    '
    'btnP3Deselect
    '
    Me.btnP3Deselect.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnP3Deselect.Location = New System.Drawing.Point(467, 271)
    Me.btnP3Deselect.Name = "btnP3Deselect"
    Me.btnP3Deselect.Size = New System.Drawing.Size(87, 27)
    Me.btnP3Deselect.TabIndex = 8
    Me.btnP3Deselect.Text = "Deselect all"
    Me.btnP3Deselect.UseVisualStyleBackColor = True
    '
    'lblP3Intro
    '
    Me.lblP3Intro.Location = New System.Drawing.Point(0, 7)
    Me.lblP3Intro.Name = "lblP3Intro"
    Me.lblP3Intro.Size = New System.Drawing.Size(542, 20)
    Me.lblP3Intro.TabIndex = 1
    Me.lblP3Intro.Text = "Label1"
    '
    'chlbP3Files
    '
    Me.chlbP3Files.CheckOnClick = True
    Me.chlbP3Files.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chlbP3Files.FormattingEnabled = True
    Me.chlbP3Files.Location = New System.Drawing.Point(0, 35)
    Me.chlbP3Files.Name = "chlbP3Files"
    Me.chlbP3Files.Size = New System.Drawing.Size(553, 220)
    Me.chlbP3Files.TabIndex = 0
    '
    'TabPage4
    '
    Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
    Me.TabPage4.Controls.Add(Me.chlbP4SelectedPlayers)
    Me.TabPage4.Controls.Add(Me.btnP4Select)
    Me.TabPage4.Controls.Add(Me.btnP4Deselect)
    Me.TabPage4.Controls.Add(Me.lblP4Intro)
    Me.TabPage4.Location = New System.Drawing.Point(0, 0)
    Me.TabPage4.Name = "TabPage4"
    Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage4.Size = New System.Drawing.Size(573, 307)
    Me.TabPage4.TabIndex = 4
    Me.TabPage4.Text = "TabPage4"
    '
    'chlbP4SelectedPlayers
    '
    Me.chlbP4SelectedPlayers.CheckOnClick = True
    Me.chlbP4SelectedPlayers.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.chlbP4SelectedPlayers.FormattingEnabled = True
    Me.chlbP4SelectedPlayers.Location = New System.Drawing.Point(0, 35)
    Me.chlbP4SelectedPlayers.Name = "chlbP4SelectedPlayers"
    Me.chlbP4SelectedPlayers.Size = New System.Drawing.Size(553, 220)
    Me.chlbP4SelectedPlayers.TabIndex = 14
    '
    'btnP4Select
    '
    Me.btnP4Select.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnP4Select.Location = New System.Drawing.Point(372, 271)
    Me.btnP4Select.Name = "btnP4Select"
    Me.btnP4Select.Size = New System.Drawing.Size(87, 27)
    Me.btnP4Select.TabIndex = 13
    Me.btnP4Select.Text = "Select all"
    Me.btnP4Select.UseVisualStyleBackColor = True
    '
    'btnP4Deselect
    '
    Me.btnP4Deselect.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.btnP4Deselect.Location = New System.Drawing.Point(467, 271)
    Me.btnP4Deselect.Name = "btnP4Deselect"
    Me.btnP4Deselect.Size = New System.Drawing.Size(87, 27)
    Me.btnP4Deselect.TabIndex = 12
    Me.btnP4Deselect.Text = "Deselect all"
    Me.btnP4Deselect.UseVisualStyleBackColor = True
    '
    'lblP4Intro
    '
    Me.lblP4Intro.Location = New System.Drawing.Point(0, 7)
    Me.lblP4Intro.Name = "lblP4Intro"
    Me.lblP4Intro.Size = New System.Drawing.Size(542, 20)
    Me.lblP4Intro.TabIndex = 11
    Me.lblP4Intro.Text = "Label1"
    '
    'TabPage5
    '
    Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
    Me.TabPage5.Controls.Add(Me.ProgressBar1)
    Me.TabPage5.Controls.Add(Me.DataGridView1)
    Me.TabPage5.Controls.Add(Me.lblP5Intro)
    Me.TabPage5.Location = New System.Drawing.Point(0, 0)
    Me.TabPage5.Name = "TabPage5"
    Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage5.Size = New System.Drawing.Size(573, 307)
    Me.TabPage5.TabIndex = 3
    Me.TabPage5.Text = "TabPage5"
    '
    'ProgressBar1
    '
    Me.ProgressBar1.Location = New System.Drawing.Point(0, 271)
    Me.ProgressBar1.Name = "ProgressBar1"
    Me.ProgressBar1.Size = New System.Drawing.Size(554, 27)
    Me.ProgressBar1.TabIndex = 3
    '
    'DataGridView1
    '
    Me.DataGridView1.AllowUserToAddRows = False
    Me.DataGridView1.AllowUserToDeleteRows = False
    Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.DataGridView1.Location = New System.Drawing.Point(0, 35)
    Me.DataGridView1.Name = "DataGridView1"
    Me.DataGridView1.ReadOnly = True
    Me.DataGridView1.RowHeadersVisible = False
    Me.DataGridView1.Size = New System.Drawing.Size(554, 230)
    Me.DataGridView1.TabIndex = 2
    '
    'lblP5Intro
    '
    Me.lblP5Intro.Location = New System.Drawing.Point(0, 7)
    Me.lblP5Intro.Name = "lblP5Intro"
    Me.lblP5Intro.Size = New System.Drawing.Size(535, 27)
    Me.lblP5Intro.TabIndex = 0
    Me.lblP5Intro.Text = "Label1"
    '
    'frmSoftwareDistribution
    '
    Me.AcceptButton = Me.btnNext
    Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnCancel
    Me.ClientSize = New System.Drawing.Size(583, 369)
    Me.ControlBox = False
    Me.Controls.Add(Me.WizardTabControl1)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnBack)
    Me.Controls.Add(Me.btnRun)
    Me.Controls.Add(Me.btnNext)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmSoftwareDistribution"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Distribute software"
    Me.WizardTabControl1.ResumeLayout(False)
    Me.TabPage1.ResumeLayout(False)
    Me.TabPage1.PerformLayout()
    Me.TabPage2.ResumeLayout(False)
    Me.TabPage2.PerformLayout()
    Me.TabPage3.ResumeLayout(False)
    Me.TabPage4.ResumeLayout(False)
    Me.TabPage5.ResumeLayout(False)
    CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents btnRun As System.Windows.Forms.Button
  Friend WithEvents btnNext As System.Windows.Forms.Button
  Friend WithEvents btnBack As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents WizardTabControl1 As WizardTabControl
  Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
  Friend WithEvents lblP1Intro As System.Windows.Forms.Label
  Friend WithEvents chkAgree As System.Windows.Forms.CheckBox
  Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
  Friend WithEvents lblP2Intro As System.Windows.Forms.Label
  Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
  Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
  Friend WithEvents btnP2Browse As System.Windows.Forms.Button
  Friend WithEvents txtP2SelectedFolder As System.Windows.Forms.TextBox
  Friend WithEvents lblP2SelectFolder As System.Windows.Forms.Label
  Friend WithEvents chlbP3Files As System.Windows.Forms.CheckedListBox
  Friend WithEvents btnP3Select As System.Windows.Forms.Button
  Friend WithEvents btnP3Deselect As System.Windows.Forms.Button
  Friend WithEvents lblP3Intro As System.Windows.Forms.Label
  Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
  Friend WithEvents btnP4Select As System.Windows.Forms.Button
  Friend WithEvents btnP4Deselect As System.Windows.Forms.Button
  Friend WithEvents lblP4Intro As System.Windows.Forms.Label
  Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
  Friend WithEvents lblP5Intro As System.Windows.Forms.Label
  Friend WithEvents chlbP4SelectedPlayers As System.Windows.Forms.CheckedListBox
  Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
  Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
