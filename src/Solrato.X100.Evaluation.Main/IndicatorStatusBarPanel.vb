''' <summary>
''' Shows one status indicator item as a panel of a status bar and keeps the panel's text in step
''' with the item. The constructor picks the panel's sizing and drawing style once, from the item's
''' type, and then fills the text. After that, each IndicatorUpdated event that the item raises
''' refills the text through the same UpdateIndicator method. Both progress types are owner-drawn,
''' so what they look like on screen comes from the status bar's DrawItem handling rather than from
''' Text alone.
''' </summary>
Public Class IndicatorStatusBarPanel
    Inherits StatusBarPanel

#Region " Constructors "

    Friend Sub New( _
            ByVal indicator As EvaluationManagement.StatusIndicatorItem, _
            ByVal panelSize As StatusBarPanelAutoSize)
        Me._statusIndicator = indicator

        ' Size and style are set only here, from the type at construction. A type not listed keeps
        ' the panel's default size and style, and UpdateIndicator also leaves its text untouched.
        Select Case indicator.Type
        Case EvaluationManagement.StatusIndicatorType.ClickableWithText
            Me.AutoSize = StatusBarPanelAutoSize.Contents
            Exit Select

        Case EvaluationManagement.StatusIndicatorType.ProgressWithIndeterminateState
            ' Note that the user control can not make the status bar 
            ' panel draw itself. Hence we need to use ownerdraw.
            Me.AutoSize = StatusBarPanelAutoSize.Contents
            Me.Style = StatusBarPanelStyle.OwnerDraw
            Exit Select

        Case EvaluationManagement.StatusIndicatorType.ProgressWithPercent
            Me.Style = StatusBarPanelStyle.OwnerDraw
            ' Spring makes the percent panel take up whatever width the other panels leave free.
            Me.AutoSize = StatusBarPanelAutoSize.Spring
            Exit Select
        End Select

        UpdateIndicator()

    End Sub

#End Region ' Constructors

#Region " Public properties "

    Friend ReadOnly Property StatusIndicator() As EvaluationManagement.StatusIndicatorItem
        Get
            Return Me._statusIndicator
        End Get
    End Property

#End Region ' Public properties

#Region " Event handlers "

    ''' <summary>
    ''' The handler runs only because _statusIndicator is declared WithEvents, so replacing that
    ''' field would also move the subscription to the new item.
    ''' </summary>
    Private Sub _statusIndicator_IndicatorUpdated( _
            ByVal sender As Object, _
            ByVal e As EventArgs) Handles _statusIndicator.IndicatorUpdated

        UpdateIndicator()

    End Sub

#End Region ' Event handlers

#Region " Private methods "

    Private Sub UpdateIndicator()
        Select Case Me._statusIndicator.Type
        Case EvaluationManagement.StatusIndicatorType.ClickableWithText
            Me.Text = Me._statusIndicator.Text
            Exit Select

        Case EvaluationManagement.StatusIndicatorType.ProgressWithIndeterminateState
            Me.Text = Me._statusIndicator.Text
            Exit Select

        Case EvaluationManagement.StatusIndicatorType.ProgressWithPercent
            ' The text is the bare progress number: a progress of 42 becomes "42", with no percent
            ' sign added.
            Me.Text = Me._statusIndicator.Progress.ToString()
            Exit Select
        End Select
    End Sub

#End Region ' Private methods

#Region " Private fields "

    Private WithEvents _statusIndicator As EvaluationManagement.StatusIndicatorItem

#End Region ' Private fields

End Class
