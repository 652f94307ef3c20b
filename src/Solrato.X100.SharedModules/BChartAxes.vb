Namespace Global.Solrato.S200.SharedModules

    ''' <summary>
    ''' Chart axis ids for cAxisAdjustScale by side: the bottom axis and the top axis.
    ''' </summary>
    Public Enum BChartAxes
        bcaLeftBot = 0
        bcaRightTop = 1
    End Enum

End Namespace
