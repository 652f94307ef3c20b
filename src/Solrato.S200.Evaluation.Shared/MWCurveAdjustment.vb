' Computes, for one curve, each point's Y value relative to the curve's molecular weight keyword.
' PerformMWAdjustment rebuilds PointItemsAdjusted as one entry per source point, in the same
' order, and sets IsValid when any entry is valid.
Imports Solrato.Data.EvaluationDataManagement

Public Class MWCurveAdjustment
    Inherits CurveAdjustmentBase

    Friend Sub New(ByVal adjustmenBase As AdjustmentBase, ByVal curveName As String)
        MyBase.New(adjustmenBase, curveName)
    End Sub

    Public Sub PerformMWAdjustment()

        Me.ErrorMessage = ""
        Me.PointItemsAdjusted.Clear()

        Dim sampleInjection As String
        Dim mw As KeywordItem
        Dim mwValue As Double
        Dim adjustedPoint As PointItem

        Try
            For Each pointItem As PointItem In Me.PointItems

                ' Each point starts as an invalid NaN clone, so any failed step leaves it invalid
                ' rather than skipping it, which keeps the lists aligned.
                adjustedPoint = pointItem.Clone
                adjustedPoint.YValue = Single.NaN
                adjustedPoint.IsValid = False
                If pointItem.IsValid Then
                
                    sampleInjection = Me.AdjustmentBase.ReportPointAdjustment.DataReader.GetSampleInjection(pointItem.ReportPoint)

                    If sampleInjection = "" Then
                        mw = pointItem.Curve.GetKeyword(KeywordType.MolWeight)
                    Else
                        mw = pointItem.Curve.GetKeyword(KeywordType.MolWeight, sampleInjection)
                    End If

                    If Not mw Is Nothing Then

                        ' The keyword is parsed in invariant culture, so "1.5" means 1.5 under any
                        ' UI language.
                        If Double.TryParse(mw.Value, Globalization.NumberStyles.Float, Globalization.NumberFormatInfo.InvariantInfo, mwValue) = True Then

                            Select Case Me.AdjustmentBase.ReportPointAdjustment.ResponseType
                                Case ReportType.None

                                    adjustedPoint.IsValid = False

                                Case Else

                                    ' relative response calculations
                                    If pointItem.ReportPoint.IsRelativeResponseValid And mwValue <> 0 Then
                                        ' Example: Y 50 with molecular weight 200 gives 100 * 50 /
                                        ' 200 = 25. A zero weight leaves the point invalid.
                                        adjustedPoint.YValue = (100 * pointItem.YValue) / mwValue
                                        adjustedPoint.IsValid = True
                                    End If

                            End Select

                        End If

                    End If

                End If

                Me.PointItemsAdjusted.Add(adjustedPoint)

            Next

            Me.IsValid = ((From p In Me.PointItemsAdjusted Where p.IsValid Select p).Count > 0)

        Catch ex As Exception
            ' Points added before the exception remain in PointItemsAdjusted.
            Me.ErrorMessage = ex.Message
            Me.IsValid = False
        End Try

    End Sub

End Class
