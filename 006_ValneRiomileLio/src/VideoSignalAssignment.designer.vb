<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VideoSignalAssignment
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VideoSignalAssignment))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblPorG = New System.Windows.Forms.Label
        Me.ComboBoxPlayer = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.NumericUpDownHeight = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.NumericUpDownWidth = New System.Windows.Forms.NumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumericUpDownTop = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.NumericUpDownLeft = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.RadioButtonManualSize = New System.Windows.Forms.RadioButton
        Me.RadioButtonFullScreen = New System.Windows.Forms.RadioButton
        Me.ComboboxTVChannel = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.NumericUpDownHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnCancel.Location = New System.Drawing.Point(318, 621)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 27)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnOK.Location = New System.Drawing.Point(224, 621)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 27)
        Me.btnOK.TabIndex = 22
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
        Me.ComboBoxPlayer.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(14, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 15)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Channel:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.DateTimePickerDateTo)
        Me.GroupBox1.Controls.Add(Me.DateTimePickerDateFrom)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 287)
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
        Me.DateTimePickerDateTo.TabIndex = 11
        '
        'DateTimePickerDateFrom
        '
        Me.DateTimePickerDateFrom.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.DateTimePickerDateFrom.Location = New System.Drawing.Point(86, 22)
        Me.DateTimePickerDateFrom.Name = "DateTimePickerDateFrom"
        Me.DateTimePickerDateFrom.Size = New System.Drawing.Size(236, 23)
        Me.DateTimePickerDateFrom.TabIndex = 10
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxAllDay)
        Me.GroupBox2.Controls.Add(Me.MaskedTextBoxTimeTo)
        Me.GroupBox2.Controls.Add(Me.MaskedTextBoxTimeFrom)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox2.Location = New System.Drawing.Point(17, 381)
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
        Me.CheckBoxAllDay.TabIndex = 12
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
        Me.MaskedTextBoxTimeTo.TabIndex = 14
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
        Me.MaskedTextBoxTimeFrom.TabIndex = 13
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
        Me.GroupBox3.Location = New System.Drawing.Point(17, 505)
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
        Me.CheckBoxDay7.TabIndex = 21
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
        Me.CheckBoxDay6.TabIndex = 20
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
        Me.CheckBoxDay5.TabIndex = 19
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
        Me.CheckBoxDay3.TabIndex = 17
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
        Me.CheckBoxDay2.TabIndex = 16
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
        Me.CheckBoxDay4.TabIndex = 18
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
        Me.CheckBoxDay1.TabIndex = 15
        Me.CheckBoxDay1.Text = "Mondays"
        Me.CheckBoxDay1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.NumericUpDownHeight)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.NumericUpDownWidth)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.NumericUpDownTop)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.NumericUpDownLeft)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.RadioButtonManualSize)
        Me.GroupBox4.Controls.Add(Me.RadioButtonFullScreen)
        Me.GroupBox4.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.GroupBox4.Location = New System.Drawing.Point(17, 76)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(388, 204)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Size"
        '
        'NumericUpDownHeight
        '
        Me.NumericUpDownHeight.Enabled = False
        Me.NumericUpDownHeight.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.NumericUpDownHeight.Location = New System.Drawing.Point(108, 168)
        Me.NumericUpDownHeight.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownHeight.Name = "NumericUpDownHeight"
        Me.NumericUpDownHeight.Size = New System.Drawing.Size(140, 23)
        Me.NumericUpDownHeight.TabIndex = 9
        Me.NumericUpDownHeight.Value = New Decimal(New Integer() {300, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label10.Location = New System.Drawing.Point(41, 171)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 15)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Height:"
        '
        'NumericUpDownWidth
        '
        Me.NumericUpDownWidth.Enabled = False
        Me.NumericUpDownWidth.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.NumericUpDownWidth.Location = New System.Drawing.Point(108, 138)
        Me.NumericUpDownWidth.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownWidth.Name = "NumericUpDownWidth"
        Me.NumericUpDownWidth.Size = New System.Drawing.Size(140, 23)
        Me.NumericUpDownWidth.TabIndex = 8
        Me.NumericUpDownWidth.Value = New Decimal(New Integer() {400, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label9.Location = New System.Drawing.Point(41, 141)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(42, 15)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Width:"
        '
        'NumericUpDownTop
        '
        Me.NumericUpDownTop.Enabled = False
        Me.NumericUpDownTop.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.NumericUpDownTop.Location = New System.Drawing.Point(108, 108)
        Me.NumericUpDownTop.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownTop.Name = "NumericUpDownTop"
        Me.NumericUpDownTop.Size = New System.Drawing.Size(140, 23)
        Me.NumericUpDownTop.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label8.Location = New System.Drawing.Point(41, 111)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 15)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Top:"
        '
        'NumericUpDownLeft
        '
        Me.NumericUpDownLeft.Enabled = False
        Me.NumericUpDownLeft.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.NumericUpDownLeft.Location = New System.Drawing.Point(108, 75)
        Me.NumericUpDownLeft.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownLeft.Name = "NumericUpDownLeft"
        Me.NumericUpDownLeft.Size = New System.Drawing.Size(140, 23)
        Me.NumericUpDownLeft.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(41, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Left:"
        '
        'RadioButtonManualSize
        '
        Me.RadioButtonManualSize.AutoSize = True
        Me.RadioButtonManualSize.Checked = True
        Me.RadioButtonManualSize.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.RadioButtonManualSize.Location = New System.Drawing.Point(22, 48)
        Me.RadioButtonManualSize.Name = "RadioButtonManualSize"
        Me.RadioButtonManualSize.Size = New System.Drawing.Size(109, 19)
        Me.RadioButtonManualSize.TabIndex = 5
        Me.RadioButtonManualSize.TabStop = True
        Me.RadioButtonManualSize.Text = "Manual settings"
        Me.RadioButtonManualSize.UseVisualStyleBackColor = True
        '
        'RadioButtonFullScreen
        '
        Me.RadioButtonFullScreen.AutoSize = True
        Me.RadioButtonFullScreen.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.RadioButtonFullScreen.Location = New System.Drawing.Point(22, 22)
        Me.RadioButtonFullScreen.Name = "RadioButtonFullScreen"
        Me.RadioButtonFullScreen.Size = New System.Drawing.Size(81, 19)
        Me.RadioButtonFullScreen.TabIndex = 4
        Me.RadioButtonFullScreen.Text = "Full screen"
        Me.RadioButtonFullScreen.UseVisualStyleBackColor = True
        '
        'ComboboxTVChannel
        '
        Me.ComboboxTVChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboboxTVChannel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ComboboxTVChannel.FormattingEnabled = True
        Me.ComboboxTVChannel.Location = New System.Drawing.Point(105, 45)
        Me.ComboboxTVChannel.MaxDropDownItems = 20
        Me.ComboboxTVChannel.Name = "ComboboxTVChannel"
        Me.ComboboxTVChannel.Size = New System.Drawing.Size(300, 23)
        Me.ComboboxTVChannel.TabIndex = 2
        '
        'VideoSignalAssignment
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(425, 660)
        Me.Controls.Add(Me.ComboboxTVChannel)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBoxPlayer)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblPorG)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "VideoSignalAssignment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Assignment"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.NumericUpDownHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblPorG As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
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
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDownHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButtonManualSize As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFullScreen As System.Windows.Forms.RadioButton
    Friend WithEvents ComboboxTVChannel As System.Windows.Forms.ComboBox
End Class
