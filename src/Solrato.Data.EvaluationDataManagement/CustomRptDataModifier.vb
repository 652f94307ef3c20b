''' <summary> This class is a dedicated data modifier for changing report point information.
''' It may be called from the Elution User Interace controller classes when the "Save" option is invoked after modifying report points.
''' It should be part of a post-export solution.
''' Also, it can be used as an extension to the TraceDrawer analysis program.  Apparently, TraceDrawer allows multiple
''' evaluation sessions to be strung together in a single project file.  It may be possible to load and save the project
''' file without exiting TraceDrawer. Therefore this class might be useable for importing modified report point information
''' into the TraceDrawer project file. </summary>
Public Class CustomRptDataModifier
    Inherits DataModifier

    ''' <summary>
    ''' Only the evaluation manager can create this modifier; every edit goes through the shared
    ''' manager passed here.
    ''' </summary>
    Friend Sub New(ByVal data As EvaluationDataManager)
        MyBase.New(data)
    End Sub

    ''' <summary>
    ''' The manager is marked dirty only after the curve call returns, so an edit that throws
    ''' leaves the dirty flag as it was.
    ''' </summary>
    Public Sub RemoveReportPoint(ByVal curve As CurveItem, ByVal rptName As String)
        curve.RemoveReportPoint(rptName)
        _data.MakeDirty()
    End Sub

    ''' <summary>
    ''' Same as the longer overload, with an empty string passed as the relative-response source
    ''' report point.
    ''' </summary>
    Public Sub AddReportPoint(ByVal curve As CurveItem, ByVal rptName As String, ByVal rptWindow As Double, ByVal rptTime As Double)
        curve.AddReportPoint(rptName, rptWindow, rptTime, "")
        _data.MakeDirty()
    End Sub


    Public Sub AddReportPoint(ByVal curve As CurveItem, ByVal rptName As String, ByVal rptWindow As Double, ByVal rptTime As Double, ByVal rptRelRespFromRpt As String)
        curve.AddReportPoint(rptName, rptWindow, rptTime, rptRelRespFromRpt)
        _data.MakeDirty()
    End Sub


End Class
