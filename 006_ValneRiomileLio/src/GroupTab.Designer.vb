Partial Class GroupTab

    Friend WithEvents GroupDetails1 As GroupDetails

    Private Sub InitializeComponent()
        Me.GroupDetails1 = New GroupDetails()
        Me.SuspendLayout()
        '
        'GroupDetails1
        '
        Me.GroupDetails1.Location = New System.Drawing.Point(0, 0)
        Me.GroupDetails1.Name = "GroupDetails1"
        Me.GroupDetails1.Size = New System.Drawing.Size(464, 278)
        Me.GroupDetails1.TabIndex = 0
        Me.ResumeLayout(False)

    End Sub

End Class
