Imports Solrato.S200.Evaluation.[Shared]
Public Class BlankSubtractionCurveAdjustment
    Inherits CurveAdjustmentBase

#Region " Private Variables"
    Private _blankCyclesList As List(Of FileCycleKey)
#End Region

#Region " Constructor"

    Friend Sub New(ByVal adjustmenBase As AdjustmentBase, ByVal curveName As String)
        MyBase.New(adjustmenBase, curveName)
    End Sub

#End Region

#Region " Public Properties"

    Private ReadOnly Property BlankSubtraction() As [Shared].BlankSubtraction
        Get
            Return DirectCast(AdjustmentBase, BlankSubtraction)
        End Get
    End Property

    ''' <summary>
    ''' Gets list of cycles which are to be treated as blanks
    ''' </summary>
    Public ReadOnly Property BlankCyclesList() As List(Of FileCycleKey)
        Get
            Return _blankCyclesList
        End Get
    End Property

#End Region

#Region " Public Methods"

    ''' <summary>
    ''' Errors are not thrown to the caller. They are reported through ErrorMessage and IsValid =
    ''' False, and PointItemsAdjusted keeps whatever was added before the failure.
    ''' </summary>
    Public Sub PerformBlankSubtraction()
        Try
            ErrorMessage = ""
            PointItemsAdjusted.Clear()
            ' This must run before the loop, because the per-file blank lists below are filtered
            ' from the list it rebuilds.
            UpdateBlanksCycleList()

            Dim nearestPrecedingBlank, nearestFollowingBlank, nearestBlank As Integer
            Dim pt As PointItem
            For Each fileNumber As Int32 In AdjustmentBase.FileCyclesTable.Keys

                ' ToList never returns Nothing, so in practice only the Count check skips a file
                ' that has no points.
                Dim itms As List(Of PointItem) = (From p As PointItem In PointItems Where p.FileNumber = fileNumber Select p).ToList()
                'check if there are any cycles to sample blank subtract else go to next file
                If itms IsNot Nothing AndAlso itms.Count > 0 Then

                    ' get pre-computed list of blank cycles for file # fileNumber
                    Dim fileBlanks As List(Of FileCycleKey) = (From p As FileCycleKey In BlankCyclesList Where p.Filenumber = fileNumber Select p).ToList()

                    ' if no blank cycles found for file # fileNumber then go to next file else perform blank subtraction on this file
                    If fileBlanks.Count > 0 Then

                        ' fileBlanks is non-empty here, so Min and Max cannot throw on an empty
                        ' sequence.
                        Dim iMin As Integer = (From fileCycle In fileBlanks Select fileCycle.CycleNumber).Min
                        Dim iMax As Integer = (From fileCycle In fileBlanks Select fileCycle.CycleNumber).Max

                        For Each itm As PointItem In itms
                            ' A value of -1 marks "no blank on this side"; the checks below test
                            ' for > -1.
                            nearestPrecedingBlank = -1
                            nearestFollowingBlank = -1

                            Dim cycle As Int32 = itm.CycleNumber
                            ' The clone keeps PointItems unchanged, so the blank lookups below
                            ' always read raw, unsubtracted Y values.
                            Dim newItem As PointItem = DirectCast(itm.Clone(), PointItem)

                            ' A blank point is zeroed, the same as subtracting it from itself.
                            ' Because of this, later cycles never equal a blank cycle, so the Max
                            ' and Min queries below always have at least one match.
                            If fileBlanks.Contains(New FileCycleKey(fileNumber, cycle)) Then
                                newItem.YValue = 0.0
                                PointItemsAdjusted.Add(newItem)
                                Continue For
                            End If

                            If BlankSubtraction.BlankSubtractionMode = [Shared].BlankSubtractionMode.PrecedingBlank Then
                                ' for Preceding Blank mode, for a given sample, find the first preceding blank (NearestPrecedingBlank).
                                '   if the first blank cycle number after last sample cycle is less than any sample cycle number 
                                '   then assign this value (minimum cycle number), to all sample cycles that follow this last blank 
                                '   cycle as its NearestPrecedingBlank

                                If cycle > iMin Then
                                    ' With blanks at cycles 3 and 10, cycle 7 uses 3, and cycle 1
                                    ' (before every blank) falls back to the first following
                                    ' blank, 3.
                                    nearestBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber < cycle Select fileCycle.CycleNumber).Max()
                                Else
                                    nearestBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber > cycle Select fileCycle.CycleNumber).Min()
                                End If
                            ElseIf BlankSubtraction.BlankSubtractionMode = [Shared].BlankSubtractionMode.FollowingBlank Then
                                ' for Following Blank mode, for a given sample, find the first following blank (NearestFollowingBlank)
                                '   if the last blank cycle number before the last sample cycle is less than any sample cycle number 
                                '   then assign this value (maximum cycle number), to all sample cycles that follow this last blank 
                                '   cycle as its NearestFollowingBlank

                                If cycle < iMax Then
                                    ' With blanks at cycles 3 and 10, cycle 7 uses 10, and cycle
                                    ' 12 (after every blank) falls back to the last preceding
                                    ' blank, 10.
                                    nearestBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber > cycle Select fileCycle.CycleNumber).Min()
                                Else
                                    nearestBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber < cycle Select fileCycle.CycleNumber).Max()
                                End If
                            Else
                                'nearestpreceding, gets highest cycle number less than present cycle number
                                If cycle > iMin Then
                                    ' This branch also fills both neighbours for
                                    ' AverageNearestBlanks, which has no nearestBlank of its own.
                                    nearestPrecedingBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber < cycle Select fileCycle.CycleNumber).Max()
                                End If

                                'nearestfollowing, gets lowest cycle number greater than present cycle number
                                If cycle < iMax Then
                                    nearestFollowingBlank = (From fileCycle In fileBlanks Where fileCycle.CycleNumber > cycle Select fileCycle.CycleNumber).Min()
                                End If

                                If BlankSubtraction.BlankSubtractionMode = [Shared].BlankSubtractionMode.NearestBlank Then
                                    If nearestPrecedingBlank > -1 AndAlso nearestFollowingBlank > -1 Then
                                        ' for nearest blank mode, for a given sample, if the NearestPrecedingBlank > NearestFollowingBlank
                                        ' then use the NearestFollowingBlank for blank correction otherwise use the NearestPrecedingBlank
                                        If ((cycle - nearestPrecedingBlank) <= (nearestFollowingBlank - cycle)) Then
                                            nearestBlank = nearestPrecedingBlank
                                        Else
                                            nearestBlank = nearestFollowingBlank
                                        End If
                                    ElseIf nearestPrecedingBlank > -1 Then
                                        'for nearest blank mode, for a given sample, if the blank cycle number is not present
                                        'then use it for blank correction
                                        nearestBlank = nearestPrecedingBlank
                                    ElseIf nearestFollowingBlank > -1 Then
                                        'for nearest blank mode, for a given sample, if the blank cycle number is not present
                                        'then use it for blank correction
                                        nearestBlank = nearestFollowingBlank
                                    Else
                                        'for nearest blank mode, for a given sample, if the blank cycle number is not present
                                        'then make it corrected value to NaN
                                        newItem = DirectCast(itm.Clone(), PointItem)
                                        newItem.YValue = Double.NaN
                                        newItem.IsValid = False
                                        PointItemsAdjusted.Add(newItem)
                                    End If
                                End If

                            End If

                            If BlankSubtraction.BlankSubtractionMode <> [Shared].BlankSubtractionMode.AverageNearestBlanks Then
                                'For all cases besides AverageNearestBlanks case
                                pt = (From p In PointItems Where p.CycleNumber = nearestBlank AndAlso p.FileNumber = fileNumber Select p).FirstOrDefault
                                newItem.YValue -= pt.YValue
                                PointItemsAdjusted.Add(newItem)
                            Else
                                'Average Nearest Blanks
                                Dim averageBlank As Double = GetAverageNearestBlanks(nearestPrecedingBlank, nearestFollowingBlank, fileNumber)

                                newItem.YValue -= averageBlank
                                PointItemsAdjusted.Add(newItem)
                            End If

                        Next itm
                    Else

                        ' The file has samples but no included blanks, so every point is marked
                        ' NaN and invalid.
                        For Each itm As PointItem In itms
                            Dim newItem As PointItem = DirectCast(itm.Clone(), PointItem)
                            newItem.YValue = Double.NaN
                            newItem.IsValid = False
                            PointItemsAdjusted.Add(newItem)
                        Next itm


                    End If
                End If
            Next fileNumber

            ' The result is valid only if at least one adjusted point is valid. An empty result
            ' gives False.
            IsValid = (From p As PointItem In PointItemsAdjusted Where p.IsValid Select p).Count > 0
        Catch ex As Exception
            ErrorMessage = ex.Message
            IsValid = False
        End Try
    End Sub

    ''' <summary>
    ''' A neighbour of -1 is skipped. When only one neighbour exists, its value is used alone.
    ''' </summary>
    Private Function GetAverageNearestBlanks(ByVal nearestPrecedingBlank As Integer, ByVal nearestFollowingBlank As Integer, _
                                             ByVal fileNumber As Integer) As Double
        Dim result As Double
        Dim pt1 As PointItem = Nothing, pt2 As PointItem = Nothing

        If nearestPrecedingBlank > -1 Then
            pt1 = (From itm In PointItems Where itm.CycleNumber = nearestPrecedingBlank AndAlso itm.FileNumber = fileNumber Select itm).FirstOrDefault
        End If
        If nearestFollowingBlank > -1 Then
            pt2 = (From itm In PointItems Where itm.CycleNumber = nearestFollowingBlank AndAlso itm.FileNumber = fileNumber Select itm).FirstOrDefault
        End If

        If pt1 IsNot Nothing AndAlso pt2 IsNot Nothing Then
            ' Blanks reading 0.2 and 0.4 give an average blank of 0.3.
            result = (pt1.YValue + pt2.YValue) / 2.0
        ElseIf pt1 IsNot Nothing Then
            result = pt1.YValue
        ElseIf pt2 IsNot Nothing Then
            result = pt2.YValue
        End If

        ' If neither blank is found, result keeps its default of 0.0, so the sample is left
        ' unchanged.
        Return result
    End Function

    ''' <summary>
    ''' Update the blank cycles list based upon the blank subtraction parameters.
    ''' </summary>
    Private Sub UpdateBlanksCycleList()
        ' The list is rebuilt on every call, so changed blank settings or inclusion flags take
        ' effect on the next run.
        _blankCyclesList = New List(Of FileCycleKey)
        If BlankSubtraction.BlankType = [Shared].BlankType.SubtractOnSample Then
            ' Only included points whose sample name matches BlankSample and whose CycleASP
            ' matches count as blanks.
            For Each itm As PointItem In (From p As PointItem In PointItems Where p.SampleName = DirectCast(AdjustmentBase, BlankSubtraction).BlankSample AndAlso p.CycleASP = CType(16, Solrato.Data.EvaluationDataManagement.CycleASP) AndAlso p.IsIncluded Select p).ToList()
                _blankCyclesList.Add(New FileCycleKey(itm.FileNumber, itm.CycleNumber))
            Next
        Else
            ' Otherwise, included Sample points with Conc exactly 0.0 count as
            ' blanks.
            For Each itm As PointItem In (From p As PointItem In PointItems Where p.Conc = 0.0 AndAlso p.CycleASP = Solrato.Data.EvaluationDataManagement.CycleASP.Sample AndAlso p.IsIncluded Select p).ToList()
                _blankCyclesList.Add(New FileCycleKey(itm.FileNumber, itm.CycleNumber))
            Next
        End If
    End Sub

#End Region

End Class
