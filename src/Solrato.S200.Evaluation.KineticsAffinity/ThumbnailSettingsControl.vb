Imports System.Globalization

''' <summary>
''' Scale settings editor for one chart kind. The title and fits-checkbox texts are format
''' templates, so Initialize must run once per instance.
''' </summary>
Friend Class ThumbnailSettingsControl

    ''' <summary>
    ''' Occurs when the control is to be displayed in "Display Settings".
    ''' </summary>
    Public Event ShowMe As EventHandler

    ''' <summary>
    ''' Getsettings reflecting the state: scale modes and manual axis limits.
    ''' </summary>
    ''' <value>The new settings.</value>
    Public ReadOnly Property ScaleSettings() As ThumbnailScaleSettings
        Get
            ' Builds a new object from the current control state on every read. There is no Y log
            ' option here, so YLog is always False.
            Return New ThumbnailScaleSettings With _
                   { _
                       .XScaleMode = _xScaleControl.ScaleMode, _
                       .YScaleMode = _yScaleControl.ScaleMode, _
                       .XLog = _xLogCheckBox.Checked, _
                       .YLog = False, _
                       .XManualMin = _xScaleControl.ManualMin, _
                       .XManualMax = _xScaleControl.ManualMax, _
                       .YManualMin = _yScaleControl.ManualMin, _
                       .YManualMax = _yScaleControl.ManualMax, _
                       .ShowFits = _showFitsCheckBox.Checked _
                     }
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value indicating whether [X log check box visible].
    ''' </summary>
    ''' <value><c>true</c> if [X log check box visible]; otherwise, <c>false</c>.</value>
    Public Property XLogCheckBoxVisible() As Boolean
        Get
            Return _xLogCheckBox.Visible
        End Get
        Set(ByVal value As Boolean)
            _xLogCheckBox.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Initializes the control with name and data.
    ''' </summary>
    ''' <param name="name">An identifier named for the thumbnails (will be shown to the user).</param>
    ''' <param name="scaleSettings">The scale settings.</param>
    Public Sub Initialize(ByVal name As String, _
                          ByVal scaleSettings As ThumbnailScaleSettings, _
                          Byval yUnit As String, _
                          Byval xUnit As String, _
                          Byval yFormat As String, _
                          Byval xFormat As String)
        ' Replaces the {0} placeholder in the designer text. A second call would find no
        ' placeholder left to fill.
        _titleLabel.Text = String.Format(NumberFormatInfo.CurrentInfo, _titleLabel.Text, name)
        _yScaleControl.Initialize("Y", scaleSettings.YScaleMode, scaleSettings.YManualMin, scaleSettings.YManualMax, yUnit, yFormat)
        _xScaleControl.Initialize("X", scaleSettings.XScaleMode, scaleSettings.XManualMin, scaleSettings.XManualMax, xUnit, xFormat)
        _showFitsCheckBox.Text = String.Format(NumberFormatInfo.CurrentInfo, _showFitsCheckBox.Text, name)
        _showFitsCheckBox.Checked = scaleSettings.ShowFits
        _xLogCheckBox.Checked = scaleSettings.XLog
    End Sub

    ''' <summary>
    ''' Validates the input.
    ''' </summary>
    ''' <returns></returns>
    Public Function ValidateInput() As Boolean
        ' The X range is checked knowing whether log scale is on. Y is always checked as linear,
        ' matching YLog = False. AndAlso skips Y when X already fails.
        Return _xScaleControl.ValidateInput(_xLogCheckBox.Checked) AndAlso _
               _yScaleControl.ValidateInput(False)
    End Function

    Protected Overridable Sub OnShowMe(ByVal e As EventArgs)
        RaiseEvent ShowMe(Me, e)
    End Sub

    ''' <summary>
    ''' Relays either scale control's request as this control's own, so the parent can bring its tab
    ''' forward. Errors are shown here instead of escaping the event handler.
    ''' </summary>
    Private Sub ScaleControl_ShowMe(ByVal sender As Object, ByVal e As EventArgs) Handles _xScaleControl.ShowMe, _yScaleControl.ShowMe
        Try
            OnShowMe(EventArgs.Empty)
        Catch ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(Me.FindForm(), ex)
        End Try
    End Sub
End Class
