Public Class UserControl1

#Region "Declaration"

    Private _settings As MySettings = Nothing
    ''' <summary>
    ''' Filling the text boxes in the constructor raises TextChanged. This flag stops those events
    ''' from writing the values straight back.
    ''' </summary>
    Private isready As Boolean = False

#End Region


    Public Sub New(ByVal settings As MySettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'allow a transparent background
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)

        Me.BackColor = Color.Transparent

        'get instance of setting
        _settings = settings

        'refresh screen
        txtRefreshTime.Text = settings.RefreshTime
        ' These replace the designer's default texts of 300 and 1 with the stored values.
        txtMinimumScore.Text = settings.MinimumScore

        'now it is ready. this is to remove some unnecassary overhead.
        isready = True
    End Sub

    Private Sub txtRefreshTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRefreshTime.TextChanged
        'do some checks and update setting when changed
        If isready Then
            Try
                ' Text that isn't a number is ignored and the setting keeps its last value. Values
                ' below 1 are raised to 1 by the setter.
                _settings.RefreshTime = CInt(txtRefreshTime.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub txtMinimumScore_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMinimumScore.TextChanged
        'do some checks and update setting when changed
        If isready Then
            Try
                _settings.MinimumScore = CInt(txtMinimumScore.Text)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
