<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlaylistAssignment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlaylistAssignment))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblPorG = New System.Windows.Forms.Label
        Me.ComboBoxPlayer = New System.Windows.Forms.ComboBox
        Me.ComboBoxPlaylist = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxPriority = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.DateTimePickerDateTo = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerDateFrom = New System.Windows.Forms.DateTimePicker
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBoxAllDay = New System.Windows.Forms.CheckBox
        Me.MaskedTextBoxTimeTo = New System.Windows.Forms.MaskedTextBox
        Me.MaskedTextBoxTimeFrom = New System.Windows.Forms.MaskedTextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBoxDay7 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay6 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay5 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay3 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay2 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay4 = New System.Windows.Forms.CheckBox
        Me.CheckBoxDay1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnCancel.Location = New System.Drawing.Point(318, 452)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 27)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnOK.Location = New System.Drawing.Point(224, 452)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 27)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblPorG
        '
        Me.lblPorG.AutoSize = True
        Me.lblPorG.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lblPorG.Location = New System.Drawing.Point(14, 17)
        Me.lblPorG.Name = "lblPorG"
        Me.lblPorG.Size = New System.Drawing.Size(42, 15)
        Me.lblPorG.TabIndex = 6
        Me.lblPorG.Text = "Player:"
        '
        'ComboBoxPlayer
        '
        Me.ComboBoxPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPlayer.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ComboBoxPlayer.FormattingEnabled = True
        Me.ComboBoxPlayer.Location = New System.Drawing.Point(104, 14)
        Me.ComboBoxPlayer.MaxDropDownItems = 20
        Me.ComboBoxPlayer.Name = "ComboBoxPlayer"
        Me.ComboBoxPlayer.Size = New System.Drawing.Size(301, 23)
        Me.ComboBoxPlayer.TabIndex = 9
        '
        'ComboBoxPlaylist
        '
        Me.ComboBoxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPlaylist.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ComboBoxPlaylist.FormattingEnabled = True
        Me.ComboBoxPlaylist.Location = New System.Drawing.Point(104, 45)
        Me.ComboBoxPlaylist.MaxDropDownItems = 20
        Me.ComboBoxPlaylist.Name = "ComboBoxPlaylist"
        Me.ComboBoxPlaylist.Size = New System.Drawing.Size(301, 23)
        Me.ComboBoxPlaylist.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(14, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Playlist:"
        '
        'ComboBoxPriority
        '
        Me.ComboBoxPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPriority.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ComboBoxPriority.FormattingEnabled = True
        Me.ComboBoxPriority.Location = New System.Drawing.Point(104, 76)
        Me.ComboBoxPriority.Name = "ComboBoxPriority"
        Me.ComboBoxPriority.Size = New System.Drawing.Size(301, 23)
        Me.ComboBoxPriority.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(14, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 15)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Priority:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.DateTimePickerDateTo)
        Me.GroupBox1.Controls.Add(Me.DateTimePickerDateFrom)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 119)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(388, 87)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Period"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(19, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(30, 15)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "End:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(19, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 15)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Start:"
        '
        'DateTimePickerDateTo
        '
        Me.DateTimePickerDateTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.DateTimePickerDateTo.Location = New System.Drawing.Point(86, 52)
        Me.DateTimePickerDateTo.Name = "DateTimePickerDateTo"
        Me.DateTimePickerDateTo.Size = New System.Drawing.Size(236, 23)
        Me.DateTimePickerDateTo.TabIndex = 1
        '
        'DateTimePickerDateFrom
        '
        Me.DateTimePickerDateFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.DateTimePickerDateFrom.Location = New System.Drawing.Point(86, 22)
        Me.DateTimePickerDateFrom.Name = "DateTimePickerDateFrom"
        Me.DateTimePickerDateFrom.Size = New System.Drawing.Size(236, 23)
        Me.DateTimePickerDateFrom.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxAllDay)
        Me.GroupBox2.Controls.Add(Me.MaskedTextBoxTimeTo)
        Me.GroupBox2.Controls.Add(Me.MaskedTextBoxTimeFrom)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox2.Location = New System.Drawing.Point(17, 212)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(388, 118)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Timings"
        '
        'CheckBoxAllDay
        '
        Me.CheckBoxAllDay.AutoSize = True
        Me.CheckBoxAllDay.Checked = True
        Me.CheckBoxAllDay.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAllDay.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxAllDay.Location = New System.Drawing.Point(22, 27)
        Me.CheckBoxAllDay.Name = "CheckBoxAllDay"
        Me.CheckBoxAllDay.Size = New System.Drawing.Size(62, 19)
        Me.CheckBoxAllDay.TabIndex = 18
        Me.CheckBoxAllDay.Text = "All day"
        Me.CheckBoxAllDay.UseVisualStyleBackColor = True
        '
        'MaskedTextBoxTimeTo
        '
        Me.MaskedTextBoxTimeTo.Enabled = False
        Me.MaskedTextBoxTimeTo.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaskedTextBoxTimeTo.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite
        Me.MaskedTextBoxTimeTo.Location = New System.Drawing.Point(108, 83)
        Me.MaskedTextBoxTimeTo.Mask = "00:00"
        Me.MaskedTextBoxTimeTo.Name = "MaskedTextBoxTimeTo"
        Me.MaskedTextBoxTimeTo.Size = New System.Drawing.Size(40, 23)
        Me.MaskedTextBoxTimeTo.TabIndex = 17
        Me.MaskedTextBoxTimeTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaskedTextBoxTimeTo.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxTimeFrom
        '
        Me.MaskedTextBoxTimeFrom.Enabled = False
        Me.MaskedTextBoxTimeFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MaskedTextBoxTimeFrom.InsertKeyMode = System.Windows.Forms.InsertKeyMode.Overwrite
        Me.MaskedTextBoxTimeFrom.Location = New System.Drawing.Point(108, 53)
        Me.MaskedTextBoxTimeFrom.Mask = "00:00"
        Me.MaskedTextBoxTimeFrom.Name = "MaskedTextBoxTimeFrom"
        Me.MaskedTextBoxTimeFrom.Size = New System.Drawing.Size(40, 23)
        Me.MaskedTextBoxTimeFrom.TabIndex = 16
        Me.MaskedTextBoxTimeFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.MaskedTextBoxTimeFrom.ValidatingType = GetType(Date)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label6.Location = New System.Drawing.Point(41, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 15)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "End:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label7.Location = New System.Drawing.Point(41, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 15)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Start:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay7)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay6)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay5)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay3)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay2)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay4)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDay1)
        Me.GroupBox3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox3.Location = New System.Drawing.Point(17, 337)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(388, 102)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Recurrence"
        '
        'CheckBoxDay7
        '
        Me.CheckBoxDay7.AutoSize = True
        Me.CheckBoxDay7.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay7.Location = New System.Drawing.Point(22, 75)
        Me.CheckBoxDay7.Name = "CheckBoxDay7"
        Me.CheckBoxDay7.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay7.TabIndex = 6
        Me.CheckBoxDay7.Text = "Mondays"
        Me.CheckBoxDay7.UseVisualStyleBackColor = True
        '
        'CheckBoxDay6
        '
        Me.CheckBoxDay6.AutoSize = True
        Me.CheckBoxDay6.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay6.Location = New System.Drawing.Point(274, 48)
        Me.CheckBoxDay6.Name = "CheckBoxDay6"
        Me.CheckBoxDay6.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay6.TabIndex = 5
        Me.CheckBoxDay6.Text = "Mondays"
        Me.CheckBoxDay6.UseVisualStyleBackColor = True
        '
        'CheckBoxDay5
        '
        Me.CheckBoxDay5.AutoSize = True
        Me.CheckBoxDay5.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay5.Location = New System.Drawing.Point(148, 48)
        Me.CheckBoxDay5.Name = "CheckBoxDay5"
        Me.CheckBoxDay5.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay5.TabIndex = 4
        Me.CheckBoxDay5.Text = "Mondays"
        Me.CheckBoxDay5.UseVisualStyleBackColor = True
        '
        'CheckBoxDay3
        '
        Me.CheckBoxDay3.AutoSize = True
        Me.CheckBoxDay3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay3.Location = New System.Drawing.Point(274, 22)
        Me.CheckBoxDay3.Name = "CheckBoxDay3"
        Me.CheckBoxDay3.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay3.TabIndex = 3
        Me.CheckBoxDay3.Text = "Mondays"
        Me.CheckBoxDay3.UseVisualStyleBackColor = True
        '
        'CheckBoxDay2
        '
        Me.CheckBoxDay2.AutoSize = True
        Me.CheckBoxDay2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay2.Location = New System.Drawing.Point(148, 22)
        Me.CheckBoxDay2.Name = "CheckBoxDay2"
        Me.CheckBoxDay2.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay2.TabIndex = 2
        Me.CheckBoxDay2.Text = "Mondays"
        Me.CheckBoxDay2.UseVisualStyleBackColor = True
        '
        'CheckBoxDay4
        '
        Me.CheckBoxDay4.AutoSize = True
        Me.CheckBoxDay4.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay4.Location = New System.Drawing.Point(22, 48)
        Me.CheckBoxDay4.Name = "CheckBoxDay4"
        Me.CheckBoxDay4.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay4.TabIndex = 1
        Me.CheckBoxDay4.Text = "Mondays"
        Me.CheckBoxDay4.UseVisualStyleBackColor = True
        '
        'CheckBoxDay1
        '
        Me.CheckBoxDay1.AutoSize = True
        Me.CheckBoxDay1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.CheckBoxDay1.Location = New System.Drawing.Point(22, 22)
        Me.CheckBoxDay1.Name = "CheckBoxDay1"
        Me.CheckBoxDay1.Size = New System.Drawing.Size(75, 19)
        Me.CheckBoxDay1.TabIndex = 0
        Me.CheckBoxDay1.Text = "Mondays"
        Me.CheckBoxDay1.UseVisualStyleBackColor = True
        '
        'PlaylistAssignment
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(425, 492)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ComboBoxPriority)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBoxPlaylist)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBoxPlayer)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblPorG)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "PlaylistAssignment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Assignment"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblPorG As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPriority As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerDateTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerDateFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxTimeFrom As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxTimeTo As System.Windows.Forms.MaskedTextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxDay3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDay5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAllDay As System.Windows.Forms.CheckBox
End Class
