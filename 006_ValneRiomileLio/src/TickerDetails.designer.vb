<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TickerDetails
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim ThicknessAnimation1 As System.Windows.Media.Animation.ThicknessAnimation = New System.Windows.Media.Animation.ThicknessAnimation()
        Me.UcfTicker1 = New ValneRio.mileLio.ucfTicker()
        Me.SuspendLayout()
        '
        'UcfTicker1
        '
        Me.UcfTicker1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.UcfTicker1.Background = System.Drawing.Color.Black
        Me.UcfTicker1.da = ThicknessAnimation1
        Me.UcfTicker1.FontFamily = "Arial"
        Me.UcfTicker1.FontSize = CType(30, Double)
        Me.UcfTicker1.ForeGround = System.Drawing.Color.White
        Me.UcfTicker1.Location = New System.Drawing.Point(0, 0)
        Me.UcfTicker1.Margin = New System.Windows.Forms.Padding(0)
        Me.UcfTicker1.Name = "UcfTicker1"
        Me.UcfTicker1.Size = New System.Drawing.Size(350, 21)
        Me.UcfTicker1.Speed = 1
        Me.UcfTicker1.TabIndex = 0
        Me.UcfTicker1.TickerLocation = 2
        Me.UcfTicker1.TickerText = ""
        '
        'TickerDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.UcfTicker1)
        Me.Name = "TickerDetails"
        Me.Size = New System.Drawing.Size(350, 150)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcfTicker1 As ValneRio.mileLio.ucfTicker

End Class
