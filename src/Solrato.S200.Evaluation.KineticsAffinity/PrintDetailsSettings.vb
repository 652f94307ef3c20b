Imports Solrato.Math
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement

''' <summary>
''' Print options for the detail cut pages. Every option defaults to True. PrintDetailsDefault
''' is one shared instance with settable properties, so a change to it is seen by every caller
''' that reads it.
''' </summary>
Public Class PrintDetailsSettings
    ''' <summary>
    ''' Default print details settings.
    ''' </summary>
    Public Shared PrintDetailsDefault As New PrintDetailsSettings
    ''' <summary>
    ''' Determines if included curves are printed on Edit Point Local Outliers page.
    ''' </summary>
    Public Property IncludeIncludedCurves() As Boolean = True

    ''' <summary>
    ''' Determines if result and parameters are printed with detail cut.
    ''' </summary>
    Public Property IncludeResultAndParameters() As Boolean = True

    ''' <summary>
    ''' Determines if sensorgram is printed with detail cut.
    ''' </summary>
    Public Property IncludeSensorgram() As Boolean = True

    ''' <summary>
    ''' Determines if response/concentration plot is printed with detail cut.
    ''' </summary>
    Public Property IncludeResponseConcentrationPlot() As Boolean = True

End Class
