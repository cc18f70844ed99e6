Partial Class UserControl1
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRefreshTime As System.Windows.Forms.TextBox
    Friend WithEvents txtMinimumScore As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtRefreshTime = New System.Windows.Forms.TextBox
        Me.txtMinimumScore = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Refresh time (in seconds):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Minimum score:"
        '
        'txtRefreshTime
        '
        Me.txtRefreshTime.Location = New System.Drawing.Point(144, 8)
        Me.txtRefreshTime.Name = "txtRefreshTime"
        Me.txtRefreshTime.Size = New System.Drawing.Size(136, 20)
        Me.txtRefreshTime.TabIndex = 2
        Me.txtRefreshTime.Text = "300"
        '
        'txtMinimumScore
        '
        Me.txtMinimumScore.Location = New System.Drawing.Point(144, 40)
        Me.txtMinimumScore.Name = "txtMinimumScore"
        Me.txtMinimumScore.Size = New System.Drawing.Size(136, 20)
        Me.txtMinimumScore.TabIndex = 2
        Me.txtMinimumScore.Text = "1"
        '
        'UserControl1
        '
        Me.Controls.Add(Me.txtRefreshTime)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtMinimumScore)
        Me.Name = "UserControl1"
        Me.Size = New System.Drawing.Size(288, 240)
        Me.ResumeLayout(False)

    End Sub

End Class
