Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The strings and images of My.Resources (Resources.resx).
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Solrato.S200.Evaluation.KineticsAffinity.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AllAnnotations_Complete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AllAnnotations_Complete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Annotation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Annotation"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Collapse() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Collapse"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Disable() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Disable"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Expand() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Expand"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Flag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Flag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NoAnnotation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NoAnnotation"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NoFlag() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NoFlag"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Yellow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Yellow"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CONSTANT_TEXT() As String
            Get
                Return ResourceManager.GetString("CONSTANT_TEXT")
            End Get
        End Property

        Friend ReadOnly Property LOCALFIT_TEXT() As String
            Get
                Return ResourceManager.GetString("LOCALFIT_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MULTIPLE_VALUES_TEXT() As String
            Get
                Return ResourceManager.GetString("MULTIPLE_VALUES_TEXT")
            End Get
        End Property

        Friend ReadOnly Property KA_NAME() As String
            Get
                Return ResourceManager.GetString("KA_NAME")
            End Get
        End Property

        Friend ReadOnly Property KD_NAME() As String
            Get
                Return ResourceManager.GetString("KD_NAME")
            End Get
        End Property

        Friend ReadOnly Property KA1_NAME() As String
            Get
                Return ResourceManager.GetString("KA1_NAME")
            End Get
        End Property

        Friend ReadOnly Property KD1_NAME() As String
            Get
                Return ResourceManager.GetString("KD1_NAME")
            End Get
        End Property

        Friend ReadOnly Property KA2_NAME() As String
            Get
                Return ResourceManager.GetString("KA2_NAME")
            End Get
        End Property

        Friend ReadOnly Property KD2_NAME() As String
            Get
                Return ResourceManager.GetString("KD2_NAME")
            End Get
        End Property

        Friend ReadOnly Property KDAFFINITY_NAME() As String
            Get
                Return ResourceManager.GetString("KDAFFINITY_NAME")
            End Get
        End Property

        Friend ReadOnly Property MENU_EXCLUDEPOINT_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_EXCLUDEPOINT_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MENU_HIDEPOINT_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_HIDEPOINT_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MENU_RESTOREEXCLUDEDPOINTS_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_RESTOREEXCLUDEDPOINTS_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MENU_RESTOREHIDDENPOINTS_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_RESTOREHIDDENPOINTS_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MENU_SHOW_LABELS_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_SHOW_LABELS_TEXT")
            End Get
        End Property

        Friend ReadOnly Property MENU_VIEWDETAILS_TEXT() As String
            Get
                Return ResourceManager.GetString("MENU_VIEWDETAILS_TEXT")
            End Get
        End Property

        Friend ReadOnly Property UNIT_TEMPERATURE() As String
            Get
                Return ResourceManager.GetString("UNIT_TEMPERATURE")
            End Get
        End Property
    End Module
End Namespace
