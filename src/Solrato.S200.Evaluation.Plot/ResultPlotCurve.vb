' Holds one curve of a result plot, keyed by file number, cycle number and curve name, together
' with a local exclusion flag and a map from annotations to comments. Ids take the form
' "file-cycle:name", so a cycle id is the prefix of every curve id in that cycle. SaveToXmlSection
' writes a Curve element with one Annotation child per mapping. LoadCurvesFromXmlNodes reads that
' same shape back and resolves the stored Guids against a supplied annotation list.
Imports Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement
Imports System.Xml

Public Class ResultPlotCurve
    Friend Sub New(ByVal fileNo As Integer, ByVal cycleNo As Integer, ByVal curveName As String, Optional ByVal isExcluded As Boolean = False)
        Me.FileNo = fileNo
        Me.CycleNo = cycleNo
        Me.CurveName = curveName
        IsLocallyExcluded = isExcluded
    End Sub

    Friend Property IsLocallyExcluded As Boolean
    Friend Property AnnotationMappings As New Dictionary(Of Annotation, Comment)

    ''' <summary>
    ''' Rebuilt on every read, so it follows later changes to FileNo, CycleNo or CurveName; file 2,
    ''' cycle 5, name "A" gives "2-5:A".
    ''' </summary>
    Friend ReadOnly Property CurveId As String
        Get
            Return GenerateCurveId(FileNo, CycleNo, CurveName)
        End Get
    End Property

    Friend Property FileNo As Integer
    Friend Property CycleNo As Integer
    Friend Property CurveName As String

    Friend Shared Function GenerateCurveId(ByVal fileNo As Integer, ByVal cycleNo As Integer, ByVal curveName As String) As String
        Return GenerateCycleId(fileNo, cycleNo) & ":" & curveName
    End Function

    Friend Shared Function GenerateCycleId(ByVal fileNo As Integer, ByVal cycleNo As Integer) As String
        Return fileNo & "-" & cycleNo
    End Function

    ''' <summary>
    ''' Matches on file and cycle only, ignoring the curve name, and checks just the first match; no
    ''' match counts as not included.
    ''' </summary>
    Public Shared Function IsIncluded(ByVal curves As IEnumerable(Of ResultPlotCurve), ByVal fileNo As Integer, ByVal cycleNo As Integer) As Boolean
        Dim curve = curves.Where(Function(x) x.CycleNo = cycleNo AndAlso x.FileNo = fileNo).FirstOrDefault()
        If curve Is Nothing Then
            Return False
        Else
            Return Not curve.IsLocallyExcluded
        End If
    End Function

    Friend Sub SaveToXmlSection(ByVal subSection As XmlSection)
        Dim curveSection = New XmlSection("<Curve></Curve>")
        curveSection.AddAttribute("FileNo", FileNo)
        curveSection.AddAttribute("CycleNo", CycleNo)
        curveSection.AddAttribute("CurveName", CurveName)
        curveSection.AddAttribute("IsExcluded", IsLocallyExcluded)
        ' The loader below expects these exact element and attribute names, so renaming them here
        ' breaks reading saved files.
        For Each curveAnnotation As Annotation In AnnotationMappings.Keys
            Dim annotationSection As New XmlSection("<Annotation></Annotation>")
            annotationSection.AddAttribute("Id", curveAnnotation.Id.ToString)
            annotationSection.AddAttribute("CommentId", AnnotationMappings(curveAnnotation).Id.ToString)
            curveSection.AddChildSection(annotationSection)
        Next

        subSection.AddChildSection(curveSection)
    End Sub

    Friend Shared Function LoadCurvesFromXmlNodes(ByVal curveNodes As XmlNodeList, ByVal annotations As List(Of Annotation)) As List(Of ResultPlotCurve)
        Dim curves As New List(Of ResultPlotCurve)
        ' A null node list gives an empty list instead of an error.
        If Not curveNodes Is Nothing Then
            For Each xmlNodeCurve As XmlNode In curveNodes
                ' If any of the four attributes is missing, the read fails with an exception;
                ' IsExcluded must parse as a Boolean.
                Dim curve As New ResultPlotCurve(CType(xmlNodeCurve.Attributes("FileNo").Value, Integer), CType(xmlNodeCurve.Attributes("CycleNo").Value, Integer), xmlNodeCurve.Attributes("CurveName").Value, CType(xmlNodeCurve.Attributes("IsExcluded").Value, Boolean))
                ' Every child node is read as an annotation entry with Id and CommentId Guids.
                For Each xmlNodeAnnotationComment As XmlNode In xmlNodeCurve.ChildNodes
                    Dim curveAnnotation As Annotation = Nothing
                    Dim curveComment As Comment = Nothing
                    AnnotationHandler.GetAnnotationAndCommentById(New Guid(xmlNodeAnnotationComment.Attributes("Id").Value), New Guid(xmlNodeAnnotationComment.Attributes("CommentId").Value), annotations, curveAnnotation, curveComment)
                    ' Dictionary.Add throws if the same annotation appears twice under one curve.
                    curve.AnnotationMappings.Add(curveAnnotation, curveComment)
                Next
                curves.Add(curve)
            Next
        End If
        Return curves
    End Function
End Class
