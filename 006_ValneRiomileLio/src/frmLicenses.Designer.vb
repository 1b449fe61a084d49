<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenses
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicenses))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblLicensed = New System.Windows.Forms.Label
        Me.lblIsDemo = New System.Windows.Forms.Label
        Me.txtMaxPlayers = New System.Windows.Forms.TextBox
        Me.lblMaxPlayers = New System.Windows.Forms.Label
        Me.txtMaxSchedulers = New System.Windows.Forms.TextBox
        Me.lblMaxSchedulers = New System.Windows.Forms.Label
        Me.txtEndDate = New System.Windows.Forms.TextBox
        Me.lblEndDate = New System.Windows.Forms.Label
        Me.chkLicensed = New System.Windows.Forms.CheckBox
        Me.chkIsDemo = New System.Windows.Forms.CheckBox
        Me.btnOrder = New System.Windows.Forms.Button
        Me.btnActivate = New System.Windows.Forms.Button
        Me.btnDeactivate = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(473, 211)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(377, 211)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 25)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblLicensed)
        Me.GroupBox1.Controls.Add(Me.lblIsDemo)
        Me.GroupBox1.Controls.Add(Me.txtMaxPlayers)
        Me.GroupBox1.Controls.Add(Me.lblMaxPlayers)
        Me.GroupBox1.Controls.Add(Me.txtMaxSchedulers)
        Me.GroupBox1.Controls.Add(Me.lblMaxSchedulers)
        Me.GroupBox1.Controls.Add(Me.txtEndDate)
        Me.GroupBox1.Controls.Add(Me.lblEndDate)
        Me.GroupBox1.Controls.Add(Me.chkLicensed)
        Me.GroupBox1.Controls.Add(Me.chkIsDemo)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(551, 189)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'lblLicensed
        '
        Me.lblLicensed.AutoSize = True
        Me.lblLicensed.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicensed.Location = New System.Drawing.Point(41, 56)
        Me.lblLicensed.Name = "lblLicensed"
        Me.lblLicensed.Size = New System.Drawing.Size(75, 19)
        Me.lblLicensed.TabIndex = 35
        Me.lblLicensed.Text = "lblLicensed"
        '
        'lblIsDemo
        '
        Me.lblIsDemo.AutoSize = True
        Me.lblIsDemo.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIsDemo.Location = New System.Drawing.Point(41, 27)
        Me.lblIsDemo.Name = "lblIsDemo"
        Me.lblIsDemo.Size = New System.Drawing.Size(70, 19)
        Me.lblIsDemo.TabIndex = 34
        Me.lblIsDemo.Text = "lblIsDemo"
        '
        'txtMaxPlayers
        '
        Me.txtMaxPlayers.Enabled = False
        Me.txtMaxPlayers.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxPlayers.Location = New System.Drawing.Point(437, 148)
        Me.txtMaxPlayers.Name = "txtMaxPlayers"
        Me.txtMaxPlayers.Size = New System.Drawing.Size(55, 25)
        Me.txtMaxPlayers.TabIndex = 33
        '
        'lblMaxPlayers
        '
        Me.lblMaxPlayers.AutoSize = True
        Me.lblMaxPlayers.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxPlayers.Location = New System.Drawing.Point(15, 153)
        Me.lblMaxPlayers.Name = "lblMaxPlayers"
        Me.lblMaxPlayers.Size = New System.Drawing.Size(49, 19)
        Me.lblMaxPlayers.TabIndex = 32
        Me.lblMaxPlayers.Text = "Label3"
        '
        'txtMaxSchedulers
        '
        Me.txtMaxSchedulers.Enabled = False
        Me.txtMaxSchedulers.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMaxSchedulers.Location = New System.Drawing.Point(437, 117)
        Me.txtMaxSchedulers.Name = "txtMaxSchedulers"
        Me.txtMaxSchedulers.Size = New System.Drawing.Size(55, 25)
        Me.txtMaxSchedulers.TabIndex = 31
        '
        'lblMaxSchedulers
        '
        Me.lblMaxSchedulers.AutoSize = True
        Me.lblMaxSchedulers.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxSchedulers.Location = New System.Drawing.Point(15, 120)
        Me.lblMaxSchedulers.Name = "lblMaxSchedulers"
        Me.lblMaxSchedulers.Size = New System.Drawing.Size(49, 19)
        Me.lblMaxSchedulers.TabIndex = 30
        Me.lblMaxSchedulers.Text = "Label2"
        '
        'txtEndDate
        '
        Me.txtEndDate.Enabled = False
        Me.txtEndDate.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEndDate.Location = New System.Drawing.Point(437, 86)
        Me.txtEndDate.Name = "txtEndDate"
        Me.txtEndDate.Size = New System.Drawing.Size(102, 25)
        Me.txtEndDate.TabIndex = 29
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(15, 89)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(49, 19)
        Me.lblEndDate.TabIndex = 28
        Me.lblEndDate.Text = "Label1"
        '
        'chkLicensed
        '
        Me.chkLicensed.AutoSize = True
        Me.chkLicensed.Enabled = False
        Me.chkLicensed.Location = New System.Drawing.Point(19, 54)
        Me.chkLicensed.Name = "chkLicensed"
        Me.chkLicensed.Size = New System.Drawing.Size(98, 23)
        Me.chkLicensed.TabIndex = 27
        Me.chkLicensed.Text = "CheckBox2"
        Me.chkLicensed.UseVisualStyleBackColor = True
        '
        'chkIsDemo
        '
        Me.chkIsDemo.AutoSize = True
        Me.chkIsDemo.Enabled = False
        Me.chkIsDemo.Location = New System.Drawing.Point(19, 25)
        Me.chkIsDemo.Name = "chkIsDemo"
        Me.chkIsDemo.Size = New System.Drawing.Size(98, 23)
        Me.chkIsDemo.TabIndex = 26
        Me.chkIsDemo.Text = "CheckBox1"
        Me.chkIsDemo.UseVisualStyleBackColor = True
        '
        'btnOrder
        '
        Me.btnOrder.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOrder.Location = New System.Drawing.Point(12, 211)
        Me.btnOrder.Name = "btnOrder"
        Me.btnOrder.Size = New System.Drawing.Size(90, 25)
        Me.btnOrder.TabIndex = 3
        Me.btnOrder.Text = "Order"
        Me.btnOrder.UseVisualStyleBackColor = True
        Me.btnOrder.Visible = False
        '
        'btnActivate
        '
        Me.btnActivate.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivate.Location = New System.Drawing.Point(108, 211)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(90, 25)
        Me.btnActivate.TabIndex = 4
        Me.btnActivate.Text = "Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        Me.btnActivate.Visible = False
        '
        'btnDeactivate
        '
        Me.btnDeactivate.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeactivate.Location = New System.Drawing.Point(204, 211)
        Me.btnDeactivate.Name = "btnDeactivate"
        Me.btnDeactivate.Size = New System.Drawing.Size(90, 25)
        Me.btnDeactivate.TabIndex = 5
        Me.btnDeactivate.Text = "Deactivate"
        Me.btnDeactivate.UseVisualStyleBackColor = True
        Me.btnDeactivate.Visible = False
        '
        'frmLicenses
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(575, 247)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnDeactivate)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnOrder)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLicenses"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Licenses"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxPlayers As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxPlayers As System.Windows.Forms.Label
    Friend WithEvents txtMaxSchedulers As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxSchedulers As System.Windows.Forms.Label
    Friend WithEvents txtEndDate As System.Windows.Forms.TextBox
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents chkLicensed As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsDemo As System.Windows.Forms.CheckBox
    Friend WithEvents lblLicensed As System.Windows.Forms.Label
    Friend WithEvents lblIsDemo As System.Windows.Forms.Label
    Friend WithEvents btnOrder As System.Windows.Forms.Button
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents btnDeactivate As System.Windows.Forms.Button

End Class
