''' <summary>
''' Wraps one WinForms ToolTip and sets, clears or removes tip text on controls; instances must come
''' from Create, since the ToolTip is assigned only there. CreateToolTip defaults to 5000, 1000 and
''' 500 ms for the auto-pop, initial and reshow delays. SetAndPositionToolTip suits mouse-move
''' handlers: the caller keeps the last coordinates in its own variables passed ByRef. The text is
''' reassigned only when the coordinates differ from those.
''' </summary>
Public Class ToolTipManager

    Private Property Tooltip() As ToolTip

    Public Shared Function Create() As ToolTipManager
        Return New ToolTipManager() With {.Tooltip = CreateToolTip()}
    End Function

    Friend Shared Function CreateToolTip(Optional ByVal autoPopDelay As Integer = 5000,
                                         Optional ByVal initialDelay As Integer = 1000,
                                         Optional ByVal reshowDelay As Integer = 500) As ToolTip
        Return New ToolTip() With {.AutoPopDelay = autoPopDelay, .InitialDelay = initialDelay, .ReshowDelay = reshowDelay}
    End Function

    Friend Sub SetAndPositionToolTip(ByVal text As String,
                                     ByRef lastX As Integer,
                                     ByRef lastY As Integer,
                                     ByVal newX As Integer,
                                     ByVal newY As Integer,
                                     ByVal control As Control)
        If lastX <> newX OrElse lastY <> newY Then
            SetTooltip(control, text)
            lastX = newX
            lastY = newY
        End If
    End Sub

    Friend Sub SetTooltip(ByVal control As Control, ByVal toolTipText As String)
        _Tooltip.SetToolTip(control, toolTipText)
    End Sub

    Friend Sub ClearTooltip(ByVal control As Control)
        ' Empty text hides the tip for this control only, while RemoveTooltip clears the tips of
        ' every control at once.
        _Tooltip.SetToolTip(control, String.Empty)
    End Sub

    Friend Sub RemoveTooltip()
        _Tooltip.RemoveAll()
    End Sub

    Public Function GetToolTip(ByVal control As Control) As String
        Return Tooltip.GetToolTip(control)
    End Function

End Class
