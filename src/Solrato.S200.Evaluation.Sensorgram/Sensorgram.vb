' Sensorgram evaluation item that owns a sensorgram window and its settings, and plugs into the
' evaluation manager through the base-class overrides. A SensorgramSettings object is built when
' the item is created (default name and settings), opened from a file, or opened from a method.
' The form is created only after that, and the Save overrides write the settings back. The item
' talks to listeners through the OnShow, OnCloseWindow and OnUpdateData events rather than calling
' the form for those steps. Helper functions turn the selected cycle and cycle-type settings into
' lists. AdjustSensorgramCurveRemove applies blank subtraction and X/Y offsets to a curve before
' display. A change to a cycle's include state goes to the grid, then the data file, then the
' evaluation manager.
Imports System.Collections.Specialized

Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Drawing

Imports Solrato.S200.Evaluation.Shared
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.SharedModules
Imports Solrato.XmlManagement
Imports Solrato.Data

Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.S200.SharedModules.Cursor
Imports Solrato.Windows.Forms.ReportControl

Public Class Sensorgram
    Inherits Solrato.S200.Evaluation.EvaluationManagement.EvaluationItemBase

#Region "Members declaration"
    Private _sensorgramForm As SensorgramForm
    Private _sensorgramSetting As SensorgramSettings
    ''' <summary>
    ''' Lazily built copy of the data reader's keyword names. It is set to Nothing again on close.
    ''' </summary>
    Private _keyWordNames As Specialized.StringCollection
    ''' <summary>
    ''' Set by OnUpdate; it is True only when the latest handled update included new data.
    ''' </summary>
    Private _curvesHaveBeenChanged As Boolean = False
    ''' <summary>
    ''' Set to True whenever the item is loaded from a file or a method.
    ''' </summary>
    Private _doNotShowAdjustSensorgramMessage As Boolean
#End Region

#Region " Contants "
    ''' <summary>
    ''' CURVE_KEYWORD is the ColorBy fallback when the data has no "AssayStepPurpose" keyword.
    ''' </summary>
    Friend Const CURVE_KEYWORD As String = "Curve"
    Friend Const FILE_KEYWORD As String = "File"
    Friend Const CYCLE_NUMBER_KEYWORD As String = "Cycle number"
    Friend Const UNDEFINED_KEYWORD As String = "Undefined"
#End Region

#Region "OnShow, close and update"
    Friend Event OnShow(ByVal MDIParent As MdiParentBaseForm)
    Friend Event OnCloseWindow()
    Friend Event OnUpdateData()
#End Region

#Region " Public properties"
    Friend ReadOnly Property TheDataReader() As DataReader
        Get
            Return _dataReader
        End Get

    End Property

    Friend Property SensorgramSetting() As SensorgramSettings
        Get
            Return _sensorgramSetting
        End Get
        Set(ByVal Value As SensorgramSettings)
            _sensorgramSetting = Value
        End Set
    End Property

    Friend Property CurvesHaveBeenChanged() As Boolean
        Get
            Return _curvesHaveBeenChanged
        End Get
        Set(ByVal Value As Boolean)
            _curvesHaveBeenChanged = Value
        End Set
    End Property

    Friend Property DoNotShowAdjustSensorgramMessage() As Boolean
        Get
            Return _doNotShowAdjustSensorgramMessage
        End Get
        Set(ByVal Value As Boolean)
            _doNotShowAdjustSensorgramMessage = Value
        End Set
    End Property

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " OnClose---Called when sensorgram is closed"
    Protected Overrides Sub OnClose()
        _sensorgramSetting = Nothing
        ' Settings are dropped and OnCloseWindow is raised before the form is disposed, so
        ' listeners still see a live form.
        RaiseEvent OnCloseWindow()
        _keyWordNames = Nothing
        If Not _sensorgramForm Is Nothing Then
            _sensorgramForm.Dispose()
            _sensorgramForm = Nothing
        End If
    End Sub
#End Region

#Region " OnCreate---Called, when sensorgram is created for the first time "
    Protected Overrides Sub OnCreate(ByVal parent As Form, ByRef cancel As Boolean)
        Dim count As Integer = 2

        ' Get a reasonable name for this evaluation item and register   
        _name = "Sensorgram"

        ' Tries "Sensorgram", then "Sensorgram 2", "Sensorgram 3", and so on until the manager
        ' accepts the name. If the first two names are taken, the item ends up as "Sensorgram 3".
        Do While Not _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True)
            _name = "Sensorgram " & count.ToString()
            count = count + 1
        Loop

        ' Create the default settings
        _sensorgramSetting = New SensorgramSettings(_name, _dataReader)

        ' Default values for UI
        If _dataReader.KeywordNames.Contains("AssayStepPurpose") Then
            _sensorgramSetting.ColorBy = "AssayStepPurpose"
        Else
            _sensorgramSetting.ColorBy = CURVE_KEYWORD
        End If
        ' By default every available cycle type is selected.
        _sensorgramSetting.SelectedCycleTypes = _sensorgramSetting.CycleTypes
        _sensorgramSetting.ShowLegend = True
        _sensorgramSetting.LegendPos = Drawing.ContentAlignment.TopRight

        ' Get sensorgram form
        _sensorgramForm = New SensorgramForm(Me, _dataReader)

    End Sub
#End Region

#Region " OnEdit---Called, when user wants to change settings "
    ''' <summary>
    ''' The body is empty, so this returns the Boolean default, False.
    ''' </summary>
    Protected Overrides Function OnEdit(ByVal parent As Solrato.S200.Evaluation.EvaluationManagement.MdiParentBaseForm) As Boolean
    End Function
#End Region

#Region " OnShowResults---Called, when results on sensorgram have to be shown"
    Protected Overrides Sub OnShowResults(ByVal MDIParent As Solrato.S200.Evaluation.EvaluationManagement.MdiParentBaseForm)
        RaiseEvent OnShow(MDIParent)
    End Sub
#End Region

#Region " OnUpdate, Fire UpdateData event to displayed sensorgram"
    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)

        ' No reason to update hidden sensorgram
        If (type And (UpdateType.Data Or UpdateType.Settings Or UpdateType.CycleIncludedState)) <> 0 AndAlso Not _sensorgramForm Is Nothing Then
            ' The flag follows only the Data bit. For example, an update of Settings alone clears
            ' it, while Data combined with Settings sets it.
            If (type And UpdateType.Data) > 0 Then
                _curvesHaveBeenChanged = True
            Else
                _curvesHaveBeenChanged = False
            End If
            RaiseEvent OnUpdateData()
        End If
    End Sub
#End Region

#Region " OpenItemSpecific--- Called on open from file"
    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
        ' Create the default settings
        _sensorgramSetting = New SensorgramSettings("", _dataReader)
        _sensorgramSetting.LoadSettings(section, False)

        'souce fix 58721
        ' Already given the name - will retrieve after LoadSettings
        ' Get this information from the xml file
        _doNotShowAdjustSensorgramMessage = True
        _name = _sensorgramSetting.SensorgramName

        Me._sensorgramForm = New SensorgramForm(Me, _dataReader)
    End Sub
#End Region

    Protected Overrides Sub SaveItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection)
        If Not _sensorgramSetting Is Nothing Then
            _sensorgramSetting.SaveSettings(section, MyBase.Name, _dataReader, False)
        End If
    End Sub

#Region " OnOpenFromMethodItemSpecific - Called on procedure open "

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean, ByRef message As String)
        _sensorgramSetting = New SensorgramSettings("", _dataReader)
        _sensorgramSetting.LoadSettings(section, True)

        'souce fix 58721
        _name = _sensorgramSetting.SensorgramName
        _doNotShowAdjustSensorgramMessage = True

        ' VerifySettings decides whether opening is cancelled and fills message. The form is
        ' created only when opening goes ahead.
        cancel = _sensorgramSetting.VerifySettings(Me.CreatedByDefaultMethod, _dataReader, Me, message)
        If Not cancel Then
            _sensorgramForm = New SensorgramForm(Me, _dataReader)
        End If

    End Sub
#End Region

    Protected Overrides Sub SaveToMethod(ByRef section As Solrato.XmlManagement.XmlSection, ByRef cancel As Boolean)
        _sensorgramSetting.SaveSettings(section, MyBase.Name, _dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        ' The preview text comes from the settings, and the function always reports success.
        evalItemPreview = _sensorgramSetting.SaveSettingsPreview(MyBase.Name, _dataReader)
        Return True
    End Function

    Protected Overrides Sub updateName()
        ' Keeps the form's Name and caption in step with the item name once a form exists.
        If Not _sensorgramForm Is Nothing Then
            _sensorgramForm.Name = MyBase.Name
            _sensorgramForm.Text = MyBase.Name
        End If
    End Sub
#Region " Initialization--- Called once from Evaluation Manager "
    Protected Overrides Sub Initialize()
        ' Called once from the Evaluation Manager, so these global settings apply before any
        ' sensorgram is created.
        CycleEventFormatter.Settings.EvaluationSoftware = True
        SensorgramConfigSettings.Initialization()
    End Sub
    
#End Region

#Region " Helper functions to mimic obsolete DataReader methods "
    Friend Function ParseCycleTypes() As ArrayList
        Dim result As ArrayList = New ArrayList
        ' SelectedCycleTypes is used as a bit mask. Each CycleASP value whose bits overlap the
        ' mask contributes its first declared name, in enum order.
        Dim it As IEnumerator = [Enum].GetValues(GetType(CycleASP)).GetEnumerator()

        While (it.MoveNext())
            Dim cycleType As CycleASP = it.Current
            If _sensorgramSetting.SelectedCycleTypes And cycleType Then
                result.Add(FirstDeclaredName(cycleType))
            End If
        End While

        Return result
    End Function

    Friend Function ParseCycles() As ArrayList
        Dim result As ArrayList = New ArrayList

        ' Keeps the reader's cycle order. A cycle is included when its file-and-cycle key from the
        ' settings is in SelectedCycles.
        Dim it As List(Of CycleItem).Enumerator = TheDataReader.Cycles.GetEnumerator()
        Try
            While (it.MoveNext())
                Dim cycle As CycleItem = it.Current
                If _sensorgramSetting.SelectedCycles.Contains(_sensorgramSetting.GetFileAndCycleNumber(cycle)) Then
                    result.Add(cycle)
                End If
            End While
        Finally
            it.Dispose()
        End Try

        Return result

    End Function

    Friend Function KeyWordNames() As Specialized.StringCollection
        ' Built on first call only. Later changes to the reader's keywords are not picked up until
        ' OnClose clears the cache.
        If _keyWordNames Is Nothing Then
            _keyWordNames = New Specialized.StringCollection()
            Dim it As List(Of String).Enumerator = _dataReader.KeywordNames.GetEnumerator()
            Try
                While (it.MoveNext())
                    _keyWordNames.Add(it.Current)
                End While
            Finally
                it.Dispose()
            End Try

        End If
        Return _keyWordNames
    End Function

    Friend Function GetSelectedCycleTypes() As ArrayList
        Dim cycleTypes As ArrayList = New ArrayList

        ' Same mask test as ParseCycleTypes, but it returns the CycleASP values instead of their
        ' names.
        Dim it As IEnumerator = [Enum].GetValues(GetType(CycleASP)).GetEnumerator()

        While it.MoveNext()
            Dim cycleType As CycleASP = CType(it.Current, CycleASP)
            If _sensorgramSetting.SelectedCycleTypes And cycleType Then
                cycleTypes.Add(cycleType)
            End If
        End While
        Return cycleTypes
    End Function
#End Region

#Region " Calculate and apply an X/Y offset to a curve "
    ''' <summary>
    ''' Changes the curve in place and returns it. First it subtracts the blank curve if enabled,
    ''' then reads a first Y reference, a second Y reference and an X offset. If any named report
    ''' point or injection is missing, failedToAdjust is set and Nothing is returned. The curve may
    ''' already be blank-subtracted by then. Reference values stay 0 for adjustment types that are
    ''' not handled.
    ''' </summary>
    Friend Function AdjustSensorgramCurveRemove(ByVal dataCurve As CurveItem, ByVal curve As SensorgramCurveItem, ByRef xOffset As Double, ByRef failedToAdjust As Boolean) As SensorgramCurveItem

        Dim referenceValue As Double
        Dim secondReferenceValue As Double

        If _sensorgramSetting.BlankSubtractionEnabled Then
            Dim blankCycleNumber As String = ""
            Dim blankFileNumber As String = ""
            ' The blank cycle name is split into file and cycle numbers. Integer.Parse throws if
            ' either part is not numeric.
            SensorgramShared.ParseCycleName(_sensorgramSetting.BlankSubCycleName, blankFileNumber, blankCycleNumber)
            Dim blankCurve As New [Shared].SensorgramCurveItem(_dataReader.GetCurve(Integer.Parse(blankFileNumber), Integer.Parse(blankCycleNumber), _sensorgramSetting.BlankSubCurveName))
            ' The subtraction changes the curve itself; the temporary blank curve is disposed
            ' right after.
            curve.Subtract(blankCurve)
            blankCurve.Dispose()
        End If

        Dim y2AdjType As SensorgramAdjustmentType
        Dim rp As ReportPointItem
        Dim inj As InjectionItem

        Select Case _sensorgramSetting.YAdjustmentType

            Case SensorgramAdjustmentType.ZeroAtReportPoint
                ' The Y reference is the curve value at the named report point's time; the
                ' returned X is discarded.
                rp = curve.Reportpoints.Item(_sensorgramSetting.YReportPointName)
                If (rp Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                Call curve.GetPointFromX(curve.Reportpoints.Item(_sensorgramSetting.YReportPointName).Time, 0, referenceValue)

            Case SensorgramAdjustmentType.ZeroAtInjection
                inj = curve.Injections.Item(_sensorgramSetting.YInjectionName)
                If (inj Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                ' The Y reference is interpolated at the injection's start, stop or
                ' dissociation-end time, depending on the chosen event.
                Select Case _sensorgramSetting.YInjectionEvent
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStart : Call curve.InterpolateY(inj.StartTime, referenceValue)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStop : Call curve.InterpolateY(inj.StopTime, referenceValue)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtDissociationEnd : Call curve.InterpolateY(inj.DissociationEndTime, referenceValue)
                End Select

        End Select

        y2AdjType = _sensorgramSetting.Y2AdjustmentType

        Select Case y2AdjType

            Case SensorgramAdjustmentType.ZeroAtReportPoint
                rp = curve.Reportpoints.Item(_sensorgramSetting.Y2ReportPointName)
                If (rp Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                Call curve.GetPointFromX(rp.Time, 0, secondReferenceValue)

            Case SensorgramAdjustmentType.ZeroAtInjection
                inj = curve.Injections.Item(_sensorgramSetting.Y2InjectionName)
                If (inj Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                Select Case _sensorgramSetting.Y2InjectionEvent
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStart : Call curve.InterpolateY(inj.StartTime, secondReferenceValue)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStop : Call curve.InterpolateY(inj.StopTime, secondReferenceValue)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtDissociationEnd : Call curve.InterpolateY(inj.DissociationEndTime, secondReferenceValue)
                End Select

        End Select

        ' Any X adjustment type other than the three listed leaves xOffset as the caller passed
        ' it.
        Select Case _sensorgramSetting.XAdjustmentType
            Case SensorgramAdjustmentType.None : xOffset = 0
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                rp = curve.Reportpoints.Item(_sensorgramSetting.XReportPointName)
                If (rp Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                ' Report point times are used as they are, while injection times below get the
                ' data curve's time-correction delta added.
                xOffset = rp.Time
            Case SensorgramAdjustmentType.ZeroAtInjection
                inj = curve.Injections.Item(_sensorgramSetting.XInjectionName)
                If (inj Is Nothing) Then
                    failedToAdjust = True
                    Return Nothing
                End If
                Select Case _sensorgramSetting.XInjectionEvent
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStart : xOffset = inj.StartTime + dataCurve.TimeCorrectionDeltaTime(inj.StartTime)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtStop : xOffset = inj.StopTime + dataCurve.TimeCorrectionDeltaTime(inj.StopTime)
                    Case Solrato.S200.Evaluation.Shared.InjectionEventType.AtDissociationEnd : xOffset = inj.DissociationEndTime + dataCurve.TimeCorrectionDeltaTime(inj.DissociationEndTime)
                End Select
        End Select

        ' With both Y adjustments set, Y is rescaled so ref1 maps to 0 and ref2 to 100. For
        ' example, ref1 200 and ref2 700 give factor 0.2, and Y 450 becomes 50. Equal references
        ' give factor 0, which flattens the curve to 0. Str always writes a period as the decimal
        ' separator, so the expression text does not depend on locale.
        If _sensorgramSetting.Y2AdjustmentType <> SensorgramAdjustmentType.None And _sensorgramSetting.YAdjustmentType <> SensorgramAdjustmentType.None Then
            Dim ref1, ref2, factor As Double
            ref1 = referenceValue : ref2 = secondReferenceValue
            factor = If(ref1 <> ref2, 100 / (ref2 - ref1), 0)
            Call curve.Transform(-1 * xOffset, Str(factor) & "*(Y-" & Str(ref1) & ")")
        ElseIf _sensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None Then
            ' Move x-axis to the selected x value
            Call curve.Transform(-1 * xOffset, 0)
        Else
            ' Move x-axis to selected x value and apply selected constant y-offset
            Call curve.Transform(-1 * xOffset, "Y-" & Str(referenceValue))
        End If

        ' Reached only when every reference lookup succeeded.
        failedToAdjust = False
        Return curve

    End Function

 
#End Region

    Friend Sub ChangeCycleIncludeState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)
        ' The grid is updated first, then the data file, and only then is the rest of the client
        ' told about the change.
        UpdateList(fileNumber.ToString, cycleNumber.ToString, newIncludeState)
        'Change state in file
        _dataModifier.SetCycleIncludeState(fileNumber, cycleNumber, newIncludeState)

        'Notify rest of client
        _evaluationManager.Update(EvaluationManagement.UpdateType.CycleIncludedState)
    End Sub

    ''' <summary>
    ''' Finds each grid row whose column 1 matches the file and column 3 matches the cycle (ignoring
    ''' surrounding spaces) and writes "Yes" or "No" into column 2. Every matching row is changed,
    ''' not just the first.
    ''' </summary>
    Public Sub UpdateList(ByVal fileIndex As String, ByVal cycleIndex As String, ByVal included As Boolean)

        Dim sgc As Syncfusion.Windows.Forms.Grid.GridControl

        sgc = _sensorgramForm.CycleSelectBox.SpinSelectorList

        ' The grid is unlocked only for these writes and locked again afterwards.
        sgc.ReadOnly = False

        sgc.BeginUpdate()

        For n As Integer = 1 To sgc.RowCount
            If sgc.Item(n, 1).Text.Trim = fileIndex.Trim And sgc.Item(n, 3).Text.Trim = cycleIndex.Trim Then
                If included Then
                    sgc.Item(n, 2).CellValue = "Yes"
                Else
                    sgc.Item(n, 2).CellValue = "No"
                End If
            End If
        Next

        sgc.ReadOnly = True
        sgc.EndUpdate()
    End Sub

    Friend Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As StringCollection
        Dim result As StringCollection = New StringCollection

        ' Each element is converted to String as it is added, keeping the list order.
        Dim it As IEnumerator = array.GetEnumerator()
        While (it.MoveNext())
            Dim str As String = it.Current
            result.Add(str)
        End While

        Return result
    End Function

    Protected Overrides Sub Print(ByVal e As PrepareReportSectionEventArgs)
        Call _sensorgramForm.Print(e)
    End Sub

    Public Overrides Sub UpdatePrintSections()
        MyBase.ClearAllPrintSections()
        ' Registers one print section whose title is the class name and item name joined by ": ".
        MyBase.AddPrintSection("Sensorgram", Me._className + ": " + Me._name, PrintInclusionStatus.ResultsAlwaysIncludeInMethod)
    End Sub


    ''' <summary>
    ''' Shows Help Topic in the Customized HelpWindow
    ''' </summary>
    ''' <param name="owner">Owner of the HelpWindow</param>
    ''' <param name="topic"> Topic to be shown in the HelpWindow</param>
    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic)
        Try

            Solrato.Help.HelpManager.Instance.ShowHelp(owner, HelpNavigator.Topic, HelpTopicToString(topic))
        Catch ex As Exception
            Call Solrato.ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, ex)
        End Try
    End Sub


    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        ' The help topic key is "Sensorgram_" followed by the enum member's name.
        Return ("Sensorgram_" + topic.ToString)
    End Function

End Class
