<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMMS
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMMS))
    Me.wmMMS = New AxWMPLib.AxWindowsMediaPlayer
    CType(Me.wmMMS, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'wmMMS
    '
    Me.wmMMS.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wmMMS.Enabled = True
    Me.wmMMS.Location = New System.Drawing.Point(0, 0)
    Me.wmMMS.Name = "wmMMS"
    Me.wmMMS.OcxState = CType(resources.GetObject("wmMMS.OcxState"), System.Windows.Forms.AxHost.State)
    Me.wmMMS.Size = New System.Drawing.Size(284, 264)
    Me.wmMMS.TabIndex = 0
    '
    'frmMMS
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(284, 264)
    Me.Controls.Add(Me.wmMMS)
    Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Name = "frmMMS"
    Me.ShowInTaskbar = False
    Me.Text = "frmMMS"
    CType(Me.wmMMS, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents wmMMS As AxWMPLib.AxWindowsMediaPlayer
End Class
