''' <summary>
''' Presents a single screening model fit through IKineticsAffinityResults by combining
''' screening-level details (display name, icon, names, response unit) with the fit's model, curve
''' set and annotation mapping. The constructor copies every value into read-only fields, and each
''' property returns the stored value. CloseView does nothing.
''' </summary>
Public Class ScreeningResultsAdapter
    Implements IKineticsAffinityResults

    Private ReadOnly _classDisplayName As String

    Private ReadOnly _icon As System.Drawing.Icon

    Private ReadOnly _names As ItemAndEvaluationName

    Private ReadOnly _curveSet As CurveSetItem

    Private ReadOnly _fits As List(Of ModelBase)

    Private ReadOnly _responseUnit As String

    Private ReadOnly _annotationMappings As Dictionary(Of Solrato.S200.Evaluation.Shared.Annotation, Solrato.S200.Evaluation.Shared.Comment)

    ''' <summary>
    ''' Initializes a new instance of the ScreeningResultsAdapter class.
    ''' </summary>
    ''' <param name="screening">The screening data (to retrieve general data not found on a Modelfit).</param>
    ''' <param name="modelFit">The modelfit to pass on.</param>
    Public Sub New(ByVal screening As ScreeningItemBase, ByVal modelFit As ModelFit)
        If screening Is Nothing Then
            Throw New ArgumentNullException("screening")
        End If
        If modelFit Is Nothing Then
            Throw New ArgumentNullException("modelFit")
        End If

        _classDisplayName = screening.ClassDisplayName
        _icon = screening.Icon
        _names = screening.Names
        _responseUnit = screening.ResponseUnit
        ' A new list holding exactly one entry, the fit's ModelBase.
        _fits = New List(Of ModelBase)(New ModelBase() {modelFit.ModelBase})
        _curveSet = modelFit.CurveSet
        _annotationMappings = modelFit.AnnotationMapping

    End Sub

    Public ReadOnly Property ClassDisplayName() As String Implements IKineticsAffinityResults.ClassDisplayName
        Get
            Return Me._classDisplayName
        End Get
    End Property

    ''' <summary>
    ''' Left empty on purpose: the adapter owns no view that could be closed.
    ''' </summary>
    Public Sub CloseView() Implements IKineticsAffinityResults.CloseView
        ' Not applicable for Screening Individual.
    End Sub

    Public ReadOnly Property CurveSet() As CurveSetItem Implements IKineticsAffinityResults.CurveSet
        Get
            Return Me._curveSet
        End Get
    End Property

    ''' <summary>
    ''' Returns the same list instance on every call, so changes a caller makes to it are kept.
    ''' </summary>
    Public ReadOnly Property Fits() As List(Of ModelBase) Implements IKineticsAffinityResults.Fits
        Get
            Return Me._fits
        End Get
    End Property

    Public ReadOnly Property Icon() As System.Drawing.Icon Implements IKineticsAffinityResults.Icon
        Get
            Return Me._icon
        End Get
    End Property

    Public ReadOnly Property Names() As ItemAndEvaluationName Implements IKineticsAffinityResults.Names
        Get
            Return Me._names
        End Get
    End Property

    Public ReadOnly Property ResponseUnit() As String Implements IKineticsAffinityResults.ResponseUnit
        Get
            Return Me._responseUnit
        End Get
    End Property

    Public ReadOnly Property AnnotationMappings() As Dictionary(Of Solrato.S200.Evaluation.Shared.Annotation, Solrato.S200.Evaluation.Shared.Comment) Implements IKineticsAffinityResults.AnnotationMappings
        Get
            Return Me._annotationMappings
        End Get
    End Property
End Class
