''' <summary>
''' The ParameterOriginControl shows the origin of a parameter in a nice compact way.
''' </summary>
''' <remarks>
''' Depending on the origin, the text will be different.
''' </remarks>
Public Class ParameterOriginControl

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Converts the parameter's WizardResult name to an origin, then calls the enum overload to set
    ''' the label.
    ''' </summary>
    Public Sub SetOrigin(ByVal parameter As IDefaultParameter)
        ' The origin stays None when the parameter is Nothing or the name matches no case, and
        ' None blanks the label.
        Dim origin As ParameterOrigin = ParameterOrigin.None
        If parameter Is Nothing = False Then
            Select Case parameter.WizardResult.Name
                Case "Manually"
                    origin = ParameterOrigin.Manual
                Case "Kit"
                    origin = ParameterOrigin.Kit
                Case "Chip"
                    origin = ParameterOrigin.Chip
                ' For example, "Wizard" maps to Results, which shows "Values From Run".
                Case "Wizard"
                    origin = ParameterOrigin.Results
            End Select
        End If
        SetOrigin(origin)
    End Sub

    Public Sub SetOrigin(ByVal origin As ParameterOrigin)
        ' An origin with no case here leaves the label's previous text unchanged.
        Select Case origin
            Case ParameterOrigin.None
                _originLabel.Text = ""
            Case ParameterOrigin.Kit
                _originLabel.Text = "Values From Kit"
            Case ParameterOrigin.Chip
                _originLabel.Text = "Values From Chip"
            Case ParameterOrigin.Manual
                _originLabel.Text = "Manually entered"
            Case ParameterOrigin.Results
                _originLabel.Text = "Values From Run"
        End Select
    End Sub

End Class
