''' <summary>
''' Hosts two tabbed settings controls, one for sensorgram thumbnails and one for
''' response-versus-concentration thumbnails. Callers set InitialSensorgramScale and
''' InitialRespVsConcScale before the dialog loads, because OnLoad hands them, with units and number
''' formats, to the controls. After OK, SensorgramScale and RespVsConcScale build fresh settings
''' from the controls' current state. A ShowMe event from either control switches to that control's
''' tab.
''' </summary>
Public Class ThumbnailSettingsDialog

    Property SensorgramTabPageSelected() As Boolean
        Get
            Return _tabControl.SelectedTab Is _sensorgramTabPage
        End Get
        Set(ByVal value As Boolean)
            If value Then
                _tabControl.SelectedTab = _sensorgramTabPage
            Else
                _tabControl.SelectedTab = _respVsConcTabPage
            End If
        End Set
    End Property

    Property InitialSensorgramScale() As ThumbnailScaleSettings
    Property InitialRespVsConcScale() As ThumbnailScaleSettings

    ReadOnly Property SensorgramScale() As ThumbnailScaleSettings
        Get
            Return Me._sensorgramControl.ScaleSettings
        End Get
    End Property

    ReadOnly Property RespVsConcScale() As ThumbnailScaleSettings
        Get
            Return Me._respVsConcControl.ScaleSettings
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Arguments follow the order y unit, x unit, y format, x format, so the sensorgram uses RU
        ' against seconds.
        _sensorgramControl.Initialize("Sensorgram", Me.InitialSensorgramScale, "RU", "s", "0.0", "0.0")
        _respVsConcControl.Initialize("Resp vs Conc", Me.InitialRespVsConcScale, "RU", "M", "0.0", "G4")
        ' The X log option is switched on only here, for concentration; the sensorgram control's
        ' checkbox visibility is left as it is.
        _respVsConcControl.XLogCheckBoxVisible = True
    End Sub

    Private Sub SettingsControl_ShowMe(ByVal sender As Object, ByVal e As EventArgs) Handles _respVsConcControl.ShowMe, _sensorgramControl.ShowMe
        Try
            ' Any sender other than the sensorgram control selects the
            ' response-versus-concentration tab.
            If sender Is _sensorgramControl Then
                _tabControl.SelectedTab = _sensorgramTabPage
            Else
                _tabControl.SelectedTab = _respVsConcTabPage
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _helpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _helpButton.Click
        Try
            ShowHelpTopic(Me, EnumsAndHelp.HelpTopic.Preferences)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        Try
            ' OrElse short-circuits, so when the sensorgram input fails, the second control is not
            ' validated. Resetting DialogResult to None keeps the dialog open for correction.
            If Not _sensorgramControl.ValidateInput OrElse _
               Not _respVsConcControl.ValidateInput Then
                Me.DialogResult = DialogResult.None
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Try
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me, ex)
        End Try
    End Sub
End Class
