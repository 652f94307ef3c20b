Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources (Resources.resx).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Solrato.S200.Evaluation.ReportPointTable.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property REPORT_POINT_MAX_ROWS_LIMIT() As String
            Get
                Return ResourceManager.GetString("REPORT_POINT_MAX_ROWS_LIMIT")
            End Get
        End Property
    End Module
End Namespace
