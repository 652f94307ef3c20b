Option Strict On
Option Explicit On

Public Enum ColumnAlignment
    Left
    Right
    Center
End Enum

Public Enum ColumnCellType
    [Static]
    CheckBox
End Enum

Public Enum ColumnType
    General
    ParameterValue
    ParameterStandardError
    ParameterTValue
    Annotation
    RmaxCurve
    ReportParameterValue
End Enum

#Region "Appearance"
Public Enum AppearanceObjectType
    Curve
    Cursor
End Enum

''' <summary>
''' The numeric values are the widths themselves: Thin 0, Medium 8, Thick 20.
''' </summary>
Public Enum AppearanceWidth
    Thin = 0
    Medium = 8
    Thick = 20
End Enum
#End Region

''' <summary>
''' Each member is a separate bit, so values combine with Or, for example Flagged Or Selected =
''' 10. None (0) means no flag is set.
''' </summary>
<Flags()> _
Public Enum ApplyTo
    ''' <summary>
    ''' Used in EvaluationResult section to know how to process it when loading
    ''' </summary>
    None = 0
    ''' <summary>
    ''' Uiti.ApplyTo.Cleared
    ''' </summary>
    Cleared = 1
    ''' <summary>
    ''' UiTi.ApplyTo.Flagged
    ''' </summary>
    Flagged = 2
    ''' <summary>
    ''' UiTi.ApplyTo.Accepted
    ''' </summary>
    Accepted = 4
    ''' <summary>
    ''' UiTi.ApplyTo.Selected
    ''' </summary>
    Selected = 8
End Enum
