''' <summary>
''' Flattens screenings into one entry per screening, fit and model, with preview text computed once
''' when each entry is built. The order produced by CreateArray defines an index. ToIndex and
''' FromIndex use this index to move between an entry and its position among the entries of a single
''' screening.
''' </summary>
Friend Class ScreeningModelBaseFlat
    Private ReadOnly _screening As ScreeningItemBase
    Private ReadOnly _modelFit As ModelFit
    Private ReadOnly _modelBase As ModelBase

    Private ReadOnly _previewText As String

    Public ReadOnly Property Screening() As ScreeningItemBase
        Get
            Return _screening
        End Get
    End Property
    Public ReadOnly Property ModelFit() As ModelFit
        Get
            Return _modelFit
        End Get
    End Property
    Public ReadOnly Property ModelBase() As ModelBase
        Get
            Return _modelBase
        End Get
    End Property
    Public ReadOnly Property PreviewText() As String
        Get
            Return _previewText
        End Get
    End Property

    Private Sub New(ByVal screeningItem As ScreeningItemBase, ByVal fit As ModelFit, ByVal model As ModelBase)
        _screening = screeningItem
        _modelFit = fit
        _modelBase = model
        _previewText = _modelFit.ToPreview(_screening.ModelFits.CutSettings, _screening.ModelFits.Annotations, _modelBase, Nothing)
    End Sub

    Public Shared Function CreateArray(ByVal screenings As IEnumerable(Of ScreeningItemBase)) As ScreeningModelBaseFlat()
        Return screenings _
            .SelectMany(Function(s) s.Fits, Function(s, f) New With {.Screening = s, .Fit = f}) _
            .Where(Function(sf) sf.Fit.CurveSet.NoSubsets = 1) _
            .SelectMany(Function(sf) If(sf.Fit.IsAccepted, New ModelBase() {sf.Fit.ModelBase}, sf.Fit.AllModelBase.ToArray()),
                        Function(sf, m) New ScreeningModelBaseFlat(sf.Screening, sf.Fit, m)) _
            .ToArray()
    End Function

    Public Function ToIndex() As Integer
        ' Rebuilds the array on each call and matches by reference. It returns -1 if the pair no
        ' longer appears, such as a fit that has since been accepted with a different current
        ' model.
        Return IndexOf(CreateArray(New ScreeningItemBase() {_screening}), _modelFit, _modelBase)
    End Function

    Public Shared Function FromIndex(ByVal screening As ScreeningItemBase, ByVal index As Integer) As ScreeningModelBaseFlat
        ' An index outside the rebuilt array throws IndexOutOfRangeException.
        Return CreateArray(New ScreeningItemBase() {screening})(index)
    End Function

    Private Shared Function IndexOf(ByVal flats As IEnumerable(Of ScreeningModelBaseFlat), ByVal fit As ModelFit, ByVal model As ModelBase) As Integer
        Dim index As Integer = 0
        For Each flat As ScreeningModelBaseFlat In flats
            If flat.ModelFit Is fit AndAlso flat.ModelBase Is model Then
                Return index
            End If
            index += 1
        Next flat
        Return -1
    End Function

End Class
