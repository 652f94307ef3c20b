' Manages the chain of adjustments applied to one report point's response on one axis, keeping at
' most one AdjustmentBase per AdjustmentType in AxisAdjustments. The chain is ordered by
' AdjustmentType value: each adjustment is initialized from the highest-typed active adjustment
' below it, or from the raw data reader, data selection and cycle-inclusion provider when none is
' active. Changing one level first asks the user through GetAdjustmentUpdateAcceptQuestion and
' then turns off every active level above it, because those levels were computed from the old
' result. After each change the response unit is recomputed from which adjustments are active.
' Save writes the active adjustments as numbered child sections in type order, and Open replays
' them in that order, stopping at the first one that fails.
Imports Solrato.XmlManagement
Imports Solrato.S200.Evaluation
Imports Solrato.S200.Evaluation.CycleItem
Imports Solrato.Data.EvaluationDataManagement
Imports System.Windows.Forms


''' <summary>
''' Represents the adjustment properties for that the axis has one and their handling.</summary>
''' <remarks>
''' The class provides the means to change the adjustments for a given report point and axis.
''' These changes have to have immediate effect to the report point calculation.
''' Therefore the calculation of adjustments are performed.
''' Changed adjustment properties in the top adjustment level are invalidating the adjustments
''' of the lower levels as these may have based on the adjusted top adjustment level.
''' The adjustment levels are ordered with the level base on each other as follows:
''' 1. Median filtering
''' 2. Molecular Weight (MW) Adjustment 
''' 3. Adjustment for controls (AFC)
''' 4. Blank subtraction
''' </remarks>
Public Class ReportPointAdjustment

#Region "Contants"
    Private Const _REPORTPOINT_ADJUSTMENT_SECTION As String = "rpAdjustmentSection"
    ''' <summary>
    ''' Prefix for the numbered child sections that Save writes and Open reads, for example
    ''' adjustmentSection0 and adjustmentSection1.
    ''' </summary>
    Private Const _ADJUSTMENT_SECTION As String = "adjustmentSection"
    Private Const _ADJUSTMENT_TYPE_ATTRIBUTE As String = "adjustmentType"  'Used to specify the adjustment type in xml storage

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Stores the data sources that the lowest active adjustment is initialized from. The
    ''' dictionary starts empty: adjustments are created lazily by GetSpecificAdjustment or by Open.
    ''' </summary>
    Public Sub New(ByVal dataReader As DataReader, ByVal dataSelection As DataSelection, _
                   ByVal reportPointName As String, _
                   ByVal responseType As ResponseType, _
                   ByVal cycleIsIncludedInfoProvider As ICycleIsIncluded)
        _dataReader = dataReader
        _dataSelection = dataSelection
        _reportPointName = reportPointName
        _responseType = responseType
        _AxisAdjustments = New Dictionary(Of AdjustmentType, AdjustmentBase)
        Me.CycleIsIncludedInfoProvider = cycleIsIncludedInfoProvider
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Tells adjustments which cycles are included. It is handed to an adjustment only when no
    ''' lower adjustment is active to initialize it from.
    ''' </summary>
    Private Property CycleIsIncludedInfoProvider() As ICycleIsIncluded
        Get
            Return _CycleIsIncludedInfoProvider
        End Get
        Set(ByVal value As ICycleIsIncluded)
            _CycleIsIncludedInfoProvider = value
        End Set
    End Property

    Friend ReadOnly Property DataReader() As Solrato.Data.EvaluationDataManagement.DataReader
        Get
            Return _dataReader
        End Get
    End Property

    Friend ReadOnly Property DataSelection() As Solrato.Data.EvaluationDataManagement.DataSelection
        Get
            Return _dataSelection
        End Get
    End Property

    ''' <summary>
    ''' The active adjustment with the highest type, which is the end of the chain and so the one
    ''' whose result is current. It is Nothing when no adjustment is active.
    ''' </summary>
    Public ReadOnly Property CurrentAdjustment() As AdjustmentBase
        Get
            Return GetCurrentValidAdjustment()
        End Get
    End Property

    Public ReadOnly Property ReportpointName() As String
        Get
            Return _reportPointName
        End Get
    End Property

    ''' <summary>
    ''' Response based on the axis type 
    ''' </summary>
    Public ReadOnly Property ResponseType() As ResponseType
        Get
            Return _responseType
        End Get
    End Property

    Friend ReadOnly Property ResponseTypeDisplayName() As String
        Get
            ' Any value other than absolute or relative response is shown as "Slope".
            Select Case _responseType
                Case Evaluation.Shared.ResponseType.AbsoluteResponse
                    Return "Absolute Response"
                Case Evaluation.Shared.ResponseType.RelativeResponse
                    Return "Relative Response"
                Case Else
                    Return "Slope"
            End Select
        End Get
    End Property

    Public ReadOnly Property AdjustmentsInfo() As String
        Get
            ' The builder is reused between calls and emptied by setting Length to 0, so each read
            ' rebuilds the text from scratch.
            If _adjustmentsInfo Is Nothing Then
                _adjustmentsInfo = New Text.StringBuilder
            Else
                _adjustmentsInfo.Length = 0
            End If

            ' Every stored adjustment is asked for its settings text, inactive ones included, in
            ' ascending type order so the text follows the chain order.
            For Each adjustment As AdjustmentBase In (From adj In AxisAdjustments.Values Order By adj.AdjustmentType)
                adjustment.AddSettingsInfo(_adjustmentsInfo)
            Next

            If _adjustmentsInfo.Length = 0 Then
                Return ""
            Else
                Return _adjustmentsInfo.ToString
            End If
        End Get
    End Property

    Public ReadOnly Property ResponseUnit() As String
        Get
            Return _responseUnit
        End Get
    End Property

    ''' <summary>
    ''' Standard .NET numeric format strings. "G4" keeps four significant digits, which suits the
    ''' small values that MW or capture adjustment produce (0.012345 gives "0.01235", where "F1"
    ''' would give "0.0"). Otherwise one fixed decimal is used, as in 123.45 giving "123.5".
    ''' </summary>
    Public ReadOnly Property NumericalFormat() As String
        Get
            ' GetSpecificAdjustment creates and stores a missing adjustment, so reading this
            ' property adds inactive MW and capture entries to AxisAdjustments as a side effect.
            If GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive OrElse GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive Then
                Return "G4"
            Else
                Return "F1"
            End If
        End Get
    End Property


    ''' <summary>
    ''' One instance per AdjustmentType. Replacing the dictionary replaces the whole chain for this
    ''' axis.
    ''' </summary>
    Public Property AxisAdjustments() As Dictionary(Of AdjustmentType, AdjustmentBase)
        Get
            Return _AxisAdjustments
        End Get
        Set(ByVal value As Dictionary(Of AdjustmentType, AdjustmentBase))
            _AxisAdjustments = value
        End Set
    End Property

    Public ReadOnly Property AxisHasValidAdjustment() As Boolean
        Get
            Return (From adj As AdjustmentBase In AxisAdjustments.Values Where adj.IsActive).Count > 0
        End Get
    End Property

#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns the stored adjustment for the type. If none is stored yet, it creates a new one,
    ''' adds it to AxisAdjustments and returns it. A type with no case returns Nothing and stores
    ''' nothing.
    ''' </summary>
    Public Function GetSpecificAdjustment(ByVal adjustmentType As AdjustmentType) As AdjustmentBase
        If AxisAdjustments.ContainsKey(adjustmentType) = True Then
            Return AxisAdjustments(adjustmentType)
        Else
            Select Case adjustmentType
                Case AdjustmentType.MWAdjustment
                    Return CreateMWAdjustment()
                Case AdjustmentType.CaptureAdjustment
                    Return CreateCaptureAdjustment()
                Case AdjustmentType.AFCAdjustment
                    Return CreateAFCAdjustment()
                Case AdjustmentType.BlankSubtraction
                    Return CreateBlankSubtraction()
                Case AdjustmentType.MedianFiltering
                    Return CreateMedianFiltering()
                Case Else
                    Return Nothing
            End Select
        End If
    End Function

    ''' <summary>
    ''' Called before cycles are included or excluded. If an active adjustment depends on those
    ''' cycles, it shows the warning built by AffectsAdjustment. When mayCancel is False, the
    ''' adjustments are turned off without asking. Cancel is returned only when the user answers No.
    ''' On invalidation the warning text is passed back through returnMessage; otherwise
    ''' returnMessage keeps its value.
    ''' </summary>
    Public Function ContinueIncludeExclude(ByVal affectedCycles As IEnumerable(Of CycleItem), Optional ByVal mayCancel As Boolean = True, Optional ByRef returnMessage As System.Text.StringBuilder = Nothing, Optional ByVal messageType As MessageType = MessageType.IncluceExcludeCycles) As ExcludeIncludeResponse
        Dim message As New System.Text.StringBuilder
        Dim firstAffectedAdjustmentType As AdjustmentType = AdjustmentType.None

        If AffectsAdjustment(affectedCycles, firstAffectedAdjustmentType, message, messageType) Then
            'Should adjustment be cancelled if cycle that affect adjustments
            If mayCancel AndAlso (Util.EvalMessageBox(message.ToString, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No) Then
                Return ExcludeIncludeResponse.Cancel
            End If

            'Then inactivate the adjustments
            InactivateAdjustmentsFrom(firstAffectedAdjustmentType)
            ' Some of the inactivated levels may have been the ones that set the unit (AFC,
            ' capture, MW), so the unit is recomputed.
            UpdateResponseUnit()
            returnMessage = message
            Return ExcludeIncludeResponse.Invalidated
        End If
        Return ExcludeIncludeResponse.Ok
    End Function

    ''' <summary>
    ''' Check if include/exclude of the given cycles will invalidate adjustments (kept or not, 
    '''depending on the use case).
    ''' </summary>
    ''' <param name="affectedCycles">Cycles that will be included/excluded.</param>
    ''' <returns>True if adjustments will be affected by the changed listing status of the given cycles.</returns>
    Private Function AffectsAdjustment(ByVal affectedCycles As IEnumerable(Of CycleItem), ByRef firstAffectedAdjustmentType As AdjustmentType, ByRef message As System.Text.StringBuilder, Optional ByVal messageType As MessageType = MessageType.IncluceExcludeCycles) As Boolean
        ' The list is sorted ascending by type so that the first affected adjustment found is the
        ' lowest level in the chain. Everything from that level up depends on it.
        Dim activeAdjustments As List(Of AdjustmentBase) = (From adj In AxisAdjustments.Values Where adj.IsActive Order By adj.AdjustmentType Select adj).ToList

        'If there are no adjustments, then nothing is affected
        If activeAdjustments.Count = 0 Then
            Return False
        End If
        'If none of the adjustments are affected then we are done
        For Each adjustment As AdjustmentBase In activeAdjustments
            ' The loop stops at the first active adjustment that reports the cycles affect it.
            ' Higher levels are not checked, because they are invalidated anyway.
            If adjustment.AffectsAdjustment(affectedCycles) Then
                firstAffectedAdjustmentType = adjustment.AdjustmentType
                Exit For
            End If
        Next
        ' Comparing with Nothing tests the enum against its default (zero) value.
        If firstAffectedAdjustmentType = Nothing Then
            Return False
        End If

        message = New System.Text.StringBuilder

        ' The warning lists the affected adjustment and every active one above it, which is
        ' exactly the set InactivateAdjustmentsFrom will turn off.
        For Each adjustment As AdjustmentBase In activeAdjustments
            If adjustment.AdjustmentType >= firstAffectedAdjustmentType Then
                message.AppendLine(adjustment.Name)
            End If
        Next

        message.AppendLine(System.Environment.NewLine)

        If message.Length > 0 Then
            ' Only the include/exclude variant ends with the yes/no question. The edit-item
            ' variant only states that adjustments will be turned off.
            If messageType = MessageType.IncluceExcludeCycles Then
                message.Insert(0, "Include/Exclude selected cycle(s) will affect report point adjustments:" & System.Environment.NewLine)
                message.AppendLine("The report point adjustments will be turned off." & System.Environment.NewLine)
                message.AppendLine("Do you want to continue?")
            ElseIf messageType = MessageType.OnEditItem Then
                message.Insert(0, "Include/Exclude selected cycle(s) will affect report point adjustments:" & System.Environment.NewLine)
                message.AppendLine("The report point adjustments will be turned off." & System.Environment.NewLine)
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Turns off the given level and every active level above it (type &gt;= level).
    ''' InactivateAdjustmentsAfter keeps the given level and turns off only the levels above it.
    ''' </summary>
    Public Sub InactivateAdjustmentsFrom(ByVal adjustmentLevel As AdjustmentType)
        Dim adjustments As List(Of AdjustmentBase) = (From adj In AxisAdjustments.Values _
                                                        Where adj.IsActive AndAlso adj.AdjustmentType >= adjustmentLevel _
                                                        Order By adj.AdjustmentType _
                                                        Select adj).ToList

        For Each adj As AdjustmentBase In adjustments
            adj.IsActive = False
        Next
    End Sub

    ''' <summary>
    ''' Used after a level has been changed: the level itself stays active, and everything built on
    ''' its old result is turned off. The cached settings text is cleared because the set of active
    ''' adjustments changes.
    ''' </summary>
    Public Sub InactivateAdjustmentsAfter(ByVal adjustmentLevel As AdjustmentType)
        Dim adjustments As List(Of AdjustmentBase) = (From adj In AxisAdjustments.Values _
                                                      Where adj.IsActive AndAlso adj.AdjustmentType > adjustmentLevel _
                                                      Order By adj.AdjustmentType _
                                                      Select adj).ToList

        For Each adj As AdjustmentBase In adjustments
            adj.IsActive = False
        Next
        'The adjustment info will change
        _adjustmentsInfo = Nothing
    End Sub

    ''' <summary>
    ''' Edits the stored blank subtraction in place. It is initialized from the chain only when
    ''' inactive, so the settings of an active one are kept. The accept question goes to the form so
    ''' the user can confirm there, before the adjustments above it are turned off.
    ''' </summary>
    Public Function OpenBlankSubtractionSettingsForm(ByVal parentForm As Form, ByVal icon As Icon, ByVal rankingMessage As String) As DialogResult
        Dim blankAdj As BlankSubtraction = GetSpecificAdjustment(AdjustmentType.BlankSubtraction)

        ' Initializing takes input from the highest active lower level, or from the raw data when
        ' there is none.
        If blankAdj.IsActive = False Then
            InitializeAdjustment(blankAdj)
        End If

        Dim res As DialogResult = blankAdj.OpenSettingsForm(parentForm, icon, _
                                      GetAdjustmentUpdateAcceptQuestion(AdjustmentType.BlankSubtraction, rankingMessage))
        If res = DialogResult.OK Then
            'Important that invalidate of adjustments is after the adjustment is set
            InactivateAdjustmentsAfter(AdjustmentType.BlankSubtraction)
        End If
        ' Runs even on cancel, so the unit always reflects the current active set.
        UpdateResponseUnit()
        Return res
    End Function


    ''' <summary>
    ''' An empty question means no higher level is active and there is no ranking message, so the
    ''' adjustment runs without asking. Answering No returns False and leaves everything unchanged.
    ''' The return value otherwise is the result of PerformAdjustment.
    ''' </summary>
    Public Function PerformMWAdjustment(ByVal rankingMessage As String) As Boolean
        Dim message As String = GetAdjustmentUpdateAcceptQuestion(AdjustmentType.MWAdjustment, rankingMessage)


        If message <> "" Then
            If Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                'InactivateAdjustmentsAfter is executed so  excluded cycles are re-included
                InactivateAdjustmentsAfter(AdjustmentType.MWAdjustment)
            Else
                Return False
            End If
        End If


        Dim res As Boolean
        Dim mwAdj As MWAdjustment = GetSpecificAdjustment(AdjustmentType.MWAdjustment)
        ' An active MW adjustment is re-run with its existing initialization. An inactive one is
        ' first connected to the chain below it.
        If mwAdj.IsActive = False Then
            InitializeAdjustment(mwAdj)
        End If
        res = mwAdj.PerformAdjustment()
        UpdateResponseUnit()
        Return res
    End Function

    ''' <summary>
    ''' Asks the same question as PerformMWAdjustment, because turning MW off also changes the input
    ''' of every level above it. Returns False only when the user declines.
    ''' </summary>
    Public Function TurnOffMWAdjustment(ByVal rankingMessage As String) As Boolean
        Dim message As String = GetAdjustmentUpdateAcceptQuestion(AdjustmentType.MWAdjustment, rankingMessage)

        If message <> "" Then
            If Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                'InactivateAdjustmentsAfter is executed so excluded cycles are re-included
                InactivateAdjustmentsAfter(AdjustmentType.MWAdjustment)
            Else
                Return False
            End If
        End If

        ' The levels above have already been turned off at this point, so switching off MW leaves
        ' no active level that was built on its result.
        GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive = False
        UpdateResponseUnit()
        Return True
    End Function

    ''' <summary>
    ''' Same flow as PerformMWAdjustment, applied at the capture adjustment level: confirm, turn off
    ''' the higher levels, initialize if inactive, run, and update the unit.
    ''' </summary>
    Public Function PerformCaptureAdjustment(ByVal rankingMessage As String) As Boolean
        Dim message As String = GetAdjustmentUpdateAcceptQuestion(AdjustmentType.CaptureAdjustment, rankingMessage)

        If (message <> "") Then
            If (Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                'InactivateAdjustmentsAfter is executed so excluded cycles are re-included
                InactivateAdjustmentsAfter(AdjustmentType.CaptureAdjustment)
            Else
                Return False
            End If
        End If

        Dim captureAdj As CaptureAdjustment = GetSpecificAdjustment(AdjustmentType.CaptureAdjustment)
        If captureAdj.IsActive = False Then
            InitializeAdjustment(captureAdj)
        End If
        Dim res As Boolean = captureAdj.PerformAdjustment()
        UpdateResponseUnit()
        Return (res)
    End Function

    ''' <summary>
    ''' Same flow as TurnOffMWAdjustment, applied at the capture adjustment level.
    ''' </summary>
    Public Function TurnOffCaptureAdjustment(ByVal rankingMessage As String) As Boolean
        Dim message As String = GetAdjustmentUpdateAcceptQuestion(AdjustmentType.CaptureAdjustment, rankingMessage)

        If message <> "" Then
            If Util.EvalMessageBox(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                'InactivateAdjustmentsAfter is executed so excluded cycles are re-included
                InactivateAdjustmentsAfter(AdjustmentType.CaptureAdjustment)
            Else
                Return False
            End If
        End If

        GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive = False
        UpdateResponseUnit()
        Return True
    End Function

    ''' <summary>
    ''' Edits the stored AFC adjustment in place, like OpenBlankSubtractionSettingsForm. The axis
    ''' label, unit, number format and openReadOnly are only passed through to the AFC form.
    ''' </summary>
    Public Function OpenAFCSettingsForm(ByVal parentForm As Form, ByVal icon As Icon, ByVal selectedCurveNames As ArrayList, _
                                       ByVal xAxisVariable As String, ByVal yAxisLabel As String, _
                                       ByVal yAxisUnit As String, ByVal yAxisNumberFormat As String, ByVal rankingMessage As String, ByVal openReadOnly As Boolean) As DialogResult

        Dim afc As AFCAdjustment = GetSpecificAdjustment(AdjustmentType.AFCAdjustment)
        If afc.IsActive = False Then
            InitializeAdjustment(afc)
        End If
        Dim res As DialogResult = afc.OpenSettingsForm(parentForm, icon, selectedCurveNames, _
                               xAxisVariable, yAxisLabel, yAxisUnit, yAxisNumberFormat, openReadOnly, _
                               GetAdjustmentUpdateAcceptQuestion(AdjustmentType.AFCAdjustment, rankingMessage))
        If res = DialogResult.OK Then
            'Important that invalidate of adjustments is after the adjustment is set
            InactivateAdjustmentsAfter(AdjustmentType.AFCAdjustment)
        End If
        UpdateResponseUnit()
        Return res
    End Function

    Public Function OpenMedianFilteringSettingsForm(ByVal parentForm As Form, ByVal icon As Icon, ByVal selectedCurveNames As List(Of String), _
                                           ByVal yAxisLabel As String, ByVal rankingAcceptQuestion As String) As DialogResult

        ' The form edits a fresh copy rather than the stored filtering. If the dialog is
        ' cancelled, the stored filtering, and anything built on it, stays as it was.
        Dim filteringCopy As MedianFiltering = New MedianFiltering(Me)
        InitializeAdjustment(filteringCopy)

        Dim existingFiltering As MedianFiltering = GetSpecificAdjustment(AdjustmentType.MedianFiltering)

        ' The existing settings are carried over only when the existing filtering is active.
        ' Otherwise the copy keeps the defaults of a new MedianFiltering.
        If existingFiltering.IsActive Then
            filteringCopy.IsActive = True
            filteringCopy.LowerLimit.Level = existingFiltering.LowerLimit.Level
            filteringCopy.UpperLimit.Level = existingFiltering.UpperLimit.Level
            filteringCopy.Window.Width = existingFiltering.Window.Width
        End If

        Dim dr As DialogResult _
            = filteringCopy.OpenSettingsForm(parentForm, icon, selectedCurveNames, yAxisLabel, _responseUnit, _
                                      GetAdjustmentUpdateAcceptQuestion(AdjustmentType.MedianFiltering, rankingAcceptQuestion), False)
        ' On OK the copy becomes the stored filtering, replacing the dictionary entry or adding
        ' one if none exists yet.
        If dr = DialogResult.OK Then
            If AxisAdjustments.ContainsKey(AdjustmentType.MedianFiltering) Then
                AxisAdjustments(AdjustmentType.MedianFiltering) = filteringCopy
            Else
                AxisAdjustments.Add(AdjustmentType.MedianFiltering, filteringCopy)
            End If
            'Important that invalidate of adjustments is after the adjustment is set
            InactivateAdjustmentsAfter(AdjustmentType.MedianFiltering)
        End If
        UpdateResponseUnit()
        Return dr
    End Function


    ''' <summary>
    ''' Calculates the message text for changes in AdjustmentLevel
    ''' </summary>
    ''' <param name="rankingMessage">Message relevant for listing of affected Y.item positions.</param>
    ''' <remarks>
    ''' When changeing an adjustment level, this function is used for setting the question when posible
    ''' calculation override cand will result in changing of reportpoint.
    ''' </remarks>
    Friend Function GetAdjustmentUpdateAcceptQuestion(ByVal currentLevel As AdjustmentType, ByVal rankingMessage As String) As String
        ' Active adjustments strictly above currentLevel, in ascending type order. These are the
        ' ones the callers turn off through InactivateAdjustmentsAfter.
        Dim adjustmentsToInactivate As List(Of AdjustmentBase)


        Dim message As New System.Text.StringBuilder
        adjustmentsToInactivate = (From adj In AxisAdjustments.Values Where adj.IsActive AndAlso adj.AdjustmentType > currentLevel Order By adj.AdjustmentType Select adj).ToList


        ' Example: if two adjustments above currentLevel are active, the text is the heading line,
        ' the two adjustment names, and then "Do you want to continue?".
        If adjustmentsToInactivate.Count > 0 Then
            message.Append("The following adjustments will be turned off:")
            message.AppendLine(System.Environment.NewLine)

            For Each adjustment As AdjustmentBase In adjustmentsToInactivate
                Select Case adjustment.AdjustmentType
                    Case AdjustmentType.MWAdjustment
                        message.AppendLine("Molecular Weight Adjustment")
                    Case AdjustmentType.CaptureAdjustment
                        message.AppendLine("Capture Adjustment")
                    Case AdjustmentType.AFCAdjustment
                        message.AppendLine("Adjustment For Controls")
                    Case AdjustmentType.BlankSubtraction
                        message.AppendLine("Blank Subtraction")
                    Case AdjustmentType.MedianFiltering
                        message.AppendLine("Median Filtering")
                End Select
            Next
        End If

        'Adding Rankling info
        If rankingMessage <> "" Then
            If (message.Length > 0) Then
                message.Append(System.Environment.NewLine)
            End If
            message.Append(rankingMessage)
        End If

        ' The question is added only when there is something to confirm, so an empty string tells
        ' callers that no confirmation is needed.
        If (message.Length > 0) Then
            'add message part that question if accept or cancel 
            message.AppendLine(System.Environment.NewLine)
            message.AppendLine("Do you want to continue?")
        End If

        Return message.ToString
    End Function

    ''' <summary>
    ''' Writes only the active adjustments, in ascending type order, under consecutive indices
    ''' starting at 0. With saveToMethod set, median filtering is never written. For example, active
    ''' MW and AFC adjustments with MW lower in type become adjustmentSection0 (MW) and
    ''' adjustmentSection1 (AFC).
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection, ByVal saveToMethod As Boolean)
        Dim ajustmentsToSave As List(Of AdjustmentBase) = (From a In AxisAdjustments.Values Order By a.AdjustmentType Select a).ToList
        Dim childSection As XmlSection
        Dim childIndex As Integer = 0
        Dim childSectionName As String
        For Each adjustment As AdjustmentBase In ajustmentsToSave
            If Not (saveToMethod AndAlso adjustment.AdjustmentType = AdjustmentType.MedianFiltering) Then
                If adjustment.IsActive Then
                    childSectionName = _ADJUSTMENT_SECTION & childIndex.ToString
                    childSection = New XmlSection("<" & childSectionName & "></" & childSectionName & ">")
                    childSection.AddAttribute(_ADJUSTMENT_TYPE_ATTRIBUTE, adjustment.AdjustmentType.ToString())
                    adjustment.Save(childSection)
                    section.AddChildSection(childSection)
                    ' The index grows only for adjustments that were written, so the indices have
                    ' no gaps. Open relies on this because it stops at the first missing index.
                    childIndex += 1
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads adjustmentSection0, adjustmentSection1 and so on until one is missing, rebuilding each
    ''' adjustment in the saved order. Each one is therefore initialized from the one loaded before
    ''' it. Loading stops at the first adjustment that cannot be opened or performed, so any later
    ''' saved adjustments are not loaded.
    ''' </summary>
    Public Sub Open(ByVal section As Solrato.XmlManagement.XmlSection, ByVal openFromTemplate As Boolean, ByRef message As String)
        Dim adjustmentSection As Solrato.XmlManagement.XmlSection
        Dim index As Integer = 0
        Dim adjType As AdjustmentType

        While True
            adjustmentSection = section.GetSection(_ADJUSTMENT_SECTION & index.ToString(Globalization.CultureInfo.CurrentCulture))
            If adjustmentSection Is Nothing Then
                Exit While
            End If
            ' The type attribute holds the enum member name written by Save. Enum.Parse throws an
            ' ArgumentException for a name that is not a member of AdjustmentType.
            adjType = CType([Enum].Parse(GetType(AdjustmentType), adjustmentSection.GetAttribute(_ADJUSTMENT_TYPE_ATTRIBUTE).Value), AdjustmentType)
            If OpenAdjustment(adjustmentSection, adjType, openFromTemplate, message) = False Then
                Exit While
            End If
            index += 1
        End While
        UpdateResponseUnit()
    End Sub
#End Region

#Region "Private"

    ''' <summary>
    ''' These factories use Dictionary.Add, which throws an ArgumentException if the type is already
    ''' stored. They are reached only from GetSpecificAdjustment after a key check, or from
    ''' OpenAdjustment, which therefore expects the type not to be stored yet.
    ''' </summary>
    Private Function CreateBlankSubtraction() As BlankSubtraction
        Dim anAdjustment As BlankSubtraction = New BlankSubtraction(Me)
        AxisAdjustments.Add(AdjustmentType.BlankSubtraction, anAdjustment)
        Return anAdjustment
    End Function
    Private Function CreateMWAdjustment() As MWAdjustment
        Dim anAdjustment As MWAdjustment = New MWAdjustment(Me)
        AxisAdjustments.Add(AdjustmentType.MWAdjustment, anAdjustment)
        Return anAdjustment
    End Function

    Private Function CreateCaptureAdjustment() As CaptureAdjustment
        Dim anAdjustment As CaptureAdjustment = New CaptureAdjustment(Me)
        AxisAdjustments.Add(AdjustmentType.CaptureAdjustment, anAdjustment)
        Return anAdjustment
    End Function

    Private Function CreateAFCAdjustment() As AFCAdjustment
        Dim anAdjustment As AFCAdjustment = New AFCAdjustment(Me)
        AxisAdjustments.Add(AdjustmentType.AFCAdjustment, anAdjustment)
        Return anAdjustment
    End Function

    Private Function CreateMedianFiltering() As MedianFiltering
        Dim anAdjustment As MedianFiltering = New MedianFiltering(Me)
        AxisAdjustments.Add(AdjustmentType.MedianFiltering, anAdjustment)
        Return anAdjustment
    End Function

    ''' <summary>
    ''' Connects an adjustment to the chain. Its input is the highest-typed active adjustment below
    ''' it; with no such adjustment, it gets the raw data reader, data selection and inclusion
    ''' provider.
    ''' </summary>
    Private Sub InitializeAdjustment(ByVal adjustment As AdjustmentBase)
        Dim activeAdjustments As AdjustmentBase = (From adj In AxisAdjustments.Values _
                                               Where adj.IsActive AndAlso adj.AdjustmentType < adjustment.AdjustmentType _
                                               Order By adj.AdjustmentType _
                                               Select adj).LastOrDefault

        If activeAdjustments Is Nothing Then
            adjustment.Initialize(DataReader, DataSelection, CycleIsIncludedInfoProvider)
        Else
            adjustment.Initialize(activeAdjustments)
        End If
    End Sub

    Private Function GetCurrentValidAdjustment() As AdjustmentBase
        Return (From adj In AxisAdjustments.Values _
            Where adj.IsActive _
            Order By adj.AdjustmentType _
            Select adj).LastOrDefault
    End Function

    ''' <summary>
    ''' Any active AFC or capture adjustment clears the unit. An active MW adjustment alone gives
    ''' "100*RU/Da". Otherwise the unit is "RU". GetSpecificAdjustment creates any of these three
    ''' adjustments that are missing, as inactive entries.
    ''' </summary>
    Private Sub UpdateResponseUnit()
        If GetSpecificAdjustment(AdjustmentType.AFCAdjustment).IsActive Or GetSpecificAdjustment(AdjustmentType.CaptureAdjustment).IsActive Then
            _responseUnit = ""
        ElseIf GetSpecificAdjustment(AdjustmentType.MWAdjustment).IsActive Then
            _responseUnit = "100*RU/Da"
        Else
            _responseUnit = "RU"
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the adjustment initialized without error, opened as active, and
    ''' performed successfully. An adjustment saved as inactive, an unknown type, or any failure
    ''' returns False, which ends the loading loop in Open.
    ''' </summary>
    Private Function OpenAdjustment(ByVal section As XmlSection, ByVal adjustmentType As AdjustmentType, ByVal openFromTemplate As Boolean, ByRef message As String) As Boolean
        Dim adjustment As AdjustmentBase

        Select Case adjustmentType
            Case AdjustmentType.BlankSubtraction
                adjustment = CreateBlankSubtraction()
            Case AdjustmentType.MWAdjustment
                adjustment = CreateMWAdjustment()
            Case AdjustmentType.CaptureAdjustment
                adjustment = CreateCaptureAdjustment()
            Case AdjustmentType.AFCAdjustment
                adjustment = CreateAFCAdjustment()
            Case AdjustmentType.MedianFiltering
                adjustment = CreateMedianFiltering()
            Case Else
                Return False
        End Select

        InitializeAdjustment(adjustment)

        If String.IsNullOrEmpty(adjustment.ErrorMessage.ToString) = True Then
            adjustment.Open(section)
            If adjustment.IsActive Then
                If adjustment.PerformAdjustment = False Then
                    ' When opening from a template, the error is returned through message for the
                    ' caller to show. Otherwise it is shown in a message box at once.
                    If openFromTemplate Then
                        message = adjustment.Name & System.Environment.NewLine & _
                        adjustment.ErrorMessage.ToString & (System.Environment.NewLine) & _
                        "Any following adjustment will be disabled." & (System.Environment.NewLine)
                    Else
                        Util.EvalMessageBox(adjustment.ErrorMessage.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    Return False
                End If
                Return True
            End If
        End If


        Return False
    End Function
#End Region

#Region "Private Members"

    Private _reportPointName As String
    Private _responseType As ResponseType
    Private _dataReader As Solrato.Data.EvaluationDataManagement.DataReader
    Private _dataSelection As Solrato.Data.EvaluationDataManagement.DataSelection
    ''' <summary>
    ''' Builder reused by AdjustmentsInfo. It is set to Nothing by InactivateAdjustmentsAfter.
    ''' </summary>
    Private _adjustmentsInfo As System.Text.StringBuilder
    ''' <summary>
    ''' Set only by UpdateResponseUnit, so it stays Nothing until the first adjustment change or
    ''' Open.
    ''' </summary>
    Private _responseUnit As String
#End Region

#Region "Public Properties"
    Private _CycleIsIncludedInfoProvider As ICycleIsIncluded
    ''' <summary>
    ''' The adjustment chain keyed by type. The constructor replaces this initial dictionary with a
    ''' new empty one.
    ''' </summary>
    Private _AxisAdjustments As Dictionary(Of AdjustmentType, AdjustmentBase) = New Dictionary(Of AdjustmentType, AdjustmentBase)
#End Region

End Class
