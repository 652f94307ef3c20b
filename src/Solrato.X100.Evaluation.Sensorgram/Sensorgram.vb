Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports Solrato.Data.DataManagementBase
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.X100.Evaluation.EvaluationManagement
Imports Solrato.XmlManagement
Imports Solrato.X100.SharedModules
Imports System.Collections.Specialized
Imports Solrato.Windows.Forms.ReportControl

''' <summary>
''' Summary for Sensorgram.
''' </summary>
Public Class Sensorgram
    Inherits EvaluationItemBase

#Region "Events"

    ''' <summary>
    ''' Events raised to the sensorgram form for show, close and data update.
    ''' </summary>
    Friend Delegate Sub OnShowEventHandler(ByVal MDIParent As Form)
    Friend Event OnShow As OnShowEventHandler

    Friend Delegate Sub OnCloseWindowEventHandler()
    Friend Event OnCloseWindow As OnCloseWindowEventHandler

    Friend Delegate Sub OnUpdateDataEventHandler()
    Friend Event OnUpdateData As OnUpdateDataEventHandler

#End Region

#Region " Constructor "
    Public Sub New()
    End Sub
#End Region

#Region " EvaluationItemBase abstract methods and properties implementation "

#Region "Fields"

    Private _sensorgramForm As SensorgramForm
    Private _sensorgramSetting As SensorgramSettings
    Private _keyWordNames As StringCollection
    ''' <summary>
    ''' Both change flags are overwritten on every OnUpdate, so they describe only the latest
    ''' update.
    ''' </summary>
    Private _curvesHaveBeenChanged As Boolean = False
    Private _cyclesHaveBeenChanged As Boolean = False
    Private _doNotShowAdjustSensorgramMessage As Boolean

    Friend Const CURVE_KEYWORD As String = "Curve"
    Friend Const UNDEFINED_KEYWORD As String = "Undefined"
    Private Const SEPARATOR As String = "-"
    Friend Const _CYCLE_NUMBER_VARIABLE As String = "Cycle Number"
    Friend Const _FILE_VARIABLE As String = "File"

#End Region

#Region "Property"

    ''' <summary>
    ''' The datareader for file
    ''' </summary>
    Friend ReadOnly Property TheDataReader() As DataReader
        Get
            Return _dataReader
        End Get
    End Property

    ''' <summary>
    ''' set/get the Sensorgramsetting
    ''' </summary>
    Friend Property SensorgramSetting() As SensorgramSettings
        Get
            Return _sensorgramSetting
        End Get
        Set(ByVal Value As SensorgramSettings)
            _sensorgramSetting = Value
        End Set
    End Property

    ''' <summary>
    ''' curve item in the sensorgram or not
    ''' </summary>
    Friend Property CurvesHaveBeenChanged() As Boolean
        Get
            Return _curvesHaveBeenChanged
        End Get
        Set(ByVal value As Boolean)
            _curvesHaveBeenChanged = value
        End Set
    End Property


    ''' <summary>
    ''' cycle is included or not
    ''' </summary>
    Friend Property CyclesHaveBeenChanged() As Boolean
        Get
            Return _cyclesHaveBeenChanged
        End Get
        Set(ByVal value As Boolean)
            _cyclesHaveBeenChanged = value
        End Set
    End Property

    ''' <summary>
    ''' should not show the Message
    ''' </summary>
    Friend Property DoNotShowAdjustSensorgramMessage() As Boolean
        Get
            Return _doNotShowAdjustSensorgramMessage
        End Get
        Set(ByVal value As Boolean)
            _doNotShowAdjustSensorgramMessage = value
        End Set
    End Property

    ''' <summary>
    ''' How many files joined together
    ''' </summary>
    Friend ReadOnly Property NumberOfJoinedFiles() As Integer
        Get
            Return _dataReader.NumberOfResultFiles
        End Get
    End Property

#End Region

#Region "Protected or public Method"

    ''' <summary>
    ''' if the instance is close
    ''' </summary>
    Protected Overrides Sub OnClose()
        ' OnCloseWindow is raised before the form is disposed, so handlers still find the form
        ' alive, though the settings are already cleared.
        _sensorgramSetting = Nothing
        RaiseEvent OnCloseWindow()
        _keyWordNames = Nothing
        If Not _sensorgramForm Is Nothing Then
            _sensorgramForm.Dispose()
            _sensorgramForm = Nothing
        End If
    End Sub


    ''' <summary>
    ''' when the instance is created, it should delete the same name as my own and then give my name
    ''' </summary>
    Protected Overrides Sub OnCreate(ByVal parent As System.Windows.Forms.Form, ByRef cancel As Boolean)
        ' Tries "Sensorgram", then "Sensorgram 2", "Sensorgram 3" and so on until the manager
        ' accepts the name.
        Dim suggestCount As Integer = 2

        _name = "Sensorgram"

        While Not _evaluationManager.VerifyEvaluationItemName(Me, _name, "", True)
            _name = "Sensorgram " & suggestCount.ToString
            suggestCount += 1
        End While


        ' Settings are built before the form, since the form is constructed from this item.
        _sensorgramSetting = New SensorgramSettings(_name, _dataReader)
        _sensorgramSetting.ColorBy = Sensorgram.CURVE_KEYWORD
        ' A new sensorgram starts with every cycle type selected.
        _sensorgramSetting.SelectedCycleTypes = _sensorgramSetting.CycleTypes
        _sensorgramSetting.ShowLegend = True
        _sensorgramSetting.LegendPos = Drawing.ContentAlignment.TopCenter

        _sensorgramForm = New SensorgramForm(Me, _dataReader)

    End Sub

    Protected Overrides Function OnEdit(ByVal parent As System.Windows.Forms.Form) As Boolean

    End Function

    ''' <summary>
    ''' when create a new instance or open the file, it will give the instance come to atop from others instance, and then will contact others instance 
    ''' </summary>
    Protected Overrides Sub OnShowResults(ByVal MDIParent As System.Windows.Forms.Form)
        RaiseEvent OnShow(MDIParent)
    End Sub

    ''' <summary>
    ''' when raise a event (add or delete a cycle for example), then the setting form should be update and also raise the event for all object who is implement of "OnUpdateDataEventHandler" 
    ''' </summary>
    ''' <param name="type">The type of the event</param>
    Protected Overrides Sub OnUpdate(ByVal type As UpdateType)
        ' Updates arriving before the form exists are ignored and leave both flags unchanged.
        If Not _sensorgramForm Is Nothing Then

            ' Layout updates mark curves as changed and IncludeState updates mark cycles as
            ' changed. Each is a bit test on the combined update type.
            If (type And UpdateType.Layout) > 0 Then
                _curvesHaveBeenChanged = True
            Else
                _curvesHaveBeenChanged = False
            End If

            If (type And UpdateType.IncludeState) > 0 Then
                _cyclesHaveBeenChanged = True
            Else
                _cyclesHaveBeenChanged = False
            End If

            RaiseEvent OnUpdateData()

        End If
    End Sub

    Protected Overrides Sub OpenItemSpecific(ByVal section As XmlSection)
        ' The item name is taken from the loaded settings, not from the default naming loop.
        _sensorgramSetting = New SensorgramSettings("", _dataReader)
        _sensorgramSetting.LoadSettings(section, False)
        _doNotShowAdjustSensorgramMessage = False

        _name = _sensorgramSetting.SensorgramName

        _sensorgramForm = New SensorgramForm(Me, _dataReader)

    End Sub

    Protected Overrides Sub SaveItemSpecific(ByRef section As XmlSection)
        ' The last argument is False here and True in SaveToMethod, separating result saving from
        ' method saving.
        _sensorgramSetting.SaveSettings(section, MyBase.Name, _dataReader, False)
    End Sub

    Protected Overrides Sub OpenFromMethodItemSpecific(ByRef section As XmlSection, ByRef cancel As Boolean, ByRef message As String)
        _sensorgramSetting = New SensorgramSettings("", _dataReader)
        _sensorgramSetting.LoadSettings(section, True)

        _name = _sensorgramSetting.SensorgramName
        _doNotShowAdjustSensorgramMessage = False

        ' The form is created only when verification does not cancel. On cancel, message carries
        ' the reason from VerifySettings.
        cancel = _sensorgramSetting.VerifySettings(MyBase.CreatedByDefaultMethod, _dataReader, Me, message)

        If Not cancel Then
            _sensorgramForm = New SensorgramForm(Me, _dataReader)
        End If
    End Sub

    ''' <summary>
    ''' Save the sensorgramsetting with name to the section(xml)
    ''' </summary>
    ''' <param name="section">the section to save the sensorgramsetting</param>
    ''' <param name="cancel">should not be forget</param>
    ''' <remarks>section is XMLnode in wrapper Class to control the xml document</remarks>
    Protected Overrides Sub SaveToMethod(ByRef section As XmlSection, ByRef cancel As Boolean)
        _sensorgramSetting.SaveSettings(section, MyBase.Name, _dataReader, True)
    End Sub

    Protected Overrides Function SaveToMethodPreview(ByRef evalItemPreview As String) As Boolean
        evalItemPreview = _sensorgramSetting.SaveSettingsPreview(MyBase.Name, _dataReader)
        Return True
    End Function

    ''' <summary>
    ''' When sensorgram name changed,the instance name is also changed
    ''' </summary>
    Protected Overrides Sub updateName()
        If Not _sensorgramForm Is Nothing Then
            _sensorgramForm.Name = MyBase.Name
            _sensorgramForm.Text = MyBase.Name
        End If

    End Sub
    Protected Overrides Sub Initialize()
        CycleEventFormatter.Settings.EvaluationSoftware = True
        SensorgramConfigSettings.Initialization()
    End Sub

#End Region

#End Region

#Region "Friend Method"

    ''' <summary>
    ''' Convert the selected cycletype from int to enum cycleASP
    ''' </summary>
    Friend Function ParseCycleTypes() As ArrayList
        Dim cycleArray As New ArrayList

        ' Returns type names, while GetSelectedCycleTypes returns enum values from the same bit
        ' test: a member whose bits all lie in the selection, once (other names of a type share
        ' its value and name).
        For Each biaCycleType As Data.EvaluationDataManagement.CycleASP In [System].Enum.GetValues(GetType(Data.EvaluationDataManagement.CycleASP))
            If (_sensorgramSetting.SelectedCycleTypes And biaCycleType) = biaCycleType AndAlso Not cycleArray.Contains(FirstDeclaredName(biaCycleType)) Then
                cycleArray.Add(FirstDeclaredName(biaCycleType))
            End If
        Next
        Return cycleArray
    End Function

    ''' <summary>
    ''' Return a arraylist, whose content is a selected cycleitem whose included is selected
    ''' </summary>
    Friend Function ParseCycles() As ArrayList

        Dim cycleArray As New ArrayList


        For Each ci As CycleItem In TheDataReader.Cycles
            ' Result order follows the data reader's cycle order, not the order of the selection.
            If _sensorgramSetting.SelectedCycles.Contains(_sensorgramSetting.GetFileAndCycleNumber(ci)) Then
                cycleArray.Add(ci)
            End If
        Next

        Return cycleArray

    End Function

    ''' <summary>
    ''' Fill the _keyWordNames with the parse function in the datareader
    ''' </summary>
    Friend Function KeyWordNames() As StringCollection
        ' The names are read once and cached until OnClose, so later changes in the reader are not
        ' picked up.
        If _keyWordNames Is Nothing Then
            _keyWordNames = New StringCollection
            For Each s As String In _dataReader.KeywordNames()
                _keyWordNames.Add(s)
            Next
        End If
        Return _keyWordNames
    End Function

    ''' <summary>
    ''' Convert the selected cycletype from int value to enum cycleASP
    ''' </summary>
    Friend Function GetSelectedCycleTypes() As ArrayList
        Dim arrayList As New ArrayList

        For Each i As Data.EvaluationDataManagement.CycleASP In [System].Enum.GetValues(GetType(Data.EvaluationDataManagement.CycleASP))
            If (_sensorgramSetting.SelectedCycleTypes And i) = i AndAlso Not arrayList.Contains(i) Then
                arrayList.Add(i)
            End If
        Next
        Return arrayList
    End Function

    ''' <summary>
    ''' adjust curve x and y settings
    ''' </summary>
    ''' <param name="curve">A copy of the original curve (does not contain the blank subtraction)</param>
    ''' <param name="xOffset">Time-offset</param>
    Friend Function AdjustSensorgramCurve(ByVal curve As SensorgramCurveItem, ByRef xOffset As Double, ByRef failedToAdjust As Boolean) As SensorgramCurveItem

        Dim yOffset1 As Double
        Dim yOffset2 As Double
        Dim reportPoint As ReportPointItem

        ' Blank subtraction runs first, so every offset below is measured on the blank-subtracted
        ' curve. The curve passed in is changed in place even when Nothing is returned.
        If _sensorgramSetting.BlankSubtractionEnabled Then
            Dim fileIndex As String = ""
            Dim cycleNumber As String = ""
            ' BlankSubCycleName must be "file-cycle". Without a hyphen both parts stay empty and
            ' Int32.Parse throws.
            ParseCycleName(_sensorgramSetting.BlankSubCycleName, fileIndex, cycleNumber)
            Dim blankCurve As SensorgramCurveItem = New SensorgramCurveItem(_dataReader.GetCurve(Int32.Parse(fileIndex), Int32.Parse(cycleNumber), _sensorgramSetting.BlankSubCurveName))
            curve.Subtract(blankCurve)
            blankCurve.Dispose()
        End If

        Select Case _sensorgramSetting.YAdjustmentType
            Case SensorgramAdjustmentType.None
                ' ok...nothing to do
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportPoint = curve.Reportpoints(_sensorgramSetting.YReportPointName)
                If reportPoint Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    curve.GetPointFromX(curve.Reportpoints(_sensorgramSetting.YReportPointName).Time, 0, yOffset1)
                End If
            Case SensorgramAdjustmentType.ZeroAtInjection
                Dim injection As InjectionItem = curve.Injections(_sensorgramSetting.YInjectionName)
                If injection Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    Select Case _sensorgramSetting.YInjectionEvent
                        Case InjectionEventType.AtStart
                            curve.GetPointFromX(injection.StartTime, 0, yOffset1)
                        Case InjectionEventType.AtStop
                            curve.GetPointFromX(injection.StopTime, 0, yOffset1)
                        Case InjectionEventType.AtDissociationEnd
                            curve.GetPointFromX(injection.DissociationEndTime, 0, yOffset1)
                        ' An unknown injection event leaves yOffset1 at 0.
                        Case Else
                            ' Something is wrong
                    End Select
                End If

            Case Else
                ' Something is wrong

        End Select

        ' Same as above, but for Y2-adjustment..

        Select Case _sensorgramSetting.Y2AdjustmentType
            Case SensorgramAdjustmentType.None

            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportPoint = curve.Reportpoints(_sensorgramSetting.Y2ReportPointName)
                If reportPoint Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    curve.GetPointFromX(reportPoint.Time, 0, yOffset2)
                End If
            Case SensorgramAdjustmentType.ZeroAtInjection
                Dim injection As InjectionItem = curve.Injections(_sensorgramSetting.Y2InjectionName)
                If injection Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    Select Case _sensorgramSetting.Y2InjectionEvent
                        Case InjectionEventType.AtStart
                            curve.GetPointFromX(injection.StartTime, 0, yOffset2)
                        Case InjectionEventType.AtStop
                            curve.GetPointFromX(injection.StopTime, 0, yOffset2)
                        Case InjectionEventType.AtDissociationEnd
                            curve.GetPointFromX(injection.DissociationEndTime, 0, yOffset2)
                        Case Else
                            ' Something is wrong
                    End Select
                End If
            Case Else
                ' Something is wrong
        End Select

        ' end Y2-adjustment

        Select Case _sensorgramSetting.XAdjustmentType

            ' Only recognized X types set xOffset. An unknown type or injection event leaves the
            ' caller's value in place.
            Case SensorgramAdjustmentType.None
                ' ok...nothing to do
                xOffset = 0.0
            Case SensorgramAdjustmentType.ZeroAtReportPoint
                reportPoint = curve.Reportpoints(_sensorgramSetting.XReportPointName)
                If reportPoint Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    xOffset = reportPoint.Time
                End If
            Case SensorgramAdjustmentType.ZeroAtInjection
                Dim injection As InjectionItem = curve.Injections(_sensorgramSetting.XInjectionName)

                If injection Is Nothing Then
                    failedToAdjust = True
                    Return Nothing
                Else
                    Select Case _sensorgramSetting.XInjectionEvent
                        Case InjectionEventType.AtStart
                            xOffset = injection.StartTime
                        Case InjectionEventType.AtStop
                            xOffset = injection.StopTime
                        Case InjectionEventType.AtDissociationEnd
                            xOffset = injection.DissociationEndTime
                    End Select
                End If
        End Select

        'Y adjusment should be performed after X adjustment to avoid errors introduced by interpolaton

        If _sensorgramSetting.Y2AdjustmentType <> SensorgramAdjustmentType.None And _sensorgramSetting.YAdjustmentType <> SensorgramAdjustmentType.None Then
            Dim factor As Double

            ' Equal offsets give a factor of 0, which flattens the curve to 0 instead of dividing
            ' by zero.
            If yOffset1 <> yOffset2 Then
                factor = 100 / (yOffset2 - yOffset1)
            Else
                factor = 0
            End If

            ' Str always writes a period as the decimal separator, whatever the culture, so the
            ' expression text does not depend on locale.
            curve.Transform(-1 * xOffset, Str(factor) + "*(Y-" + Str(yOffset1) + ")")
        ElseIf _sensorgramSetting.YAdjustmentType = SensorgramAdjustmentType.None Then
            curve.Transform(-1 * xOffset, 0)
        Else
            curve.Transform(-1 * xOffset, "Y-" + Str(yOffset1))
        End If

        'end Y adjusment

        failedToAdjust = False
        Return curve
    End Function

    ''' <summary>
    ''' change the cycleitem "included" property
    ''' </summary>
    ''' <param name="fileNumber">keeping the file number of the cycleitem</param>
    ''' <param name="cycleNumber">keepiing the number of cycleitem</param>
    ''' <param name="newIncludeState">value(true or false) of included</param>
    Friend Sub ChangeCycleIncludeState(ByVal fileNumber As Integer, ByVal cycleNumber As Integer, ByVal newIncludeState As Boolean)
        _dataModifier.SetCycleIncludeState(fileNumber, cycleNumber, newIncludeState)
        ' Changes the data first, then notifies the evaluation manager with IncludeState.
        _evaluationManager.Update(UpdateType.IncludeState)
    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Takes a curve name and returns the 
    ''' file index and cycle number.
    ''' </summary>
    Private Sub ParseCycleName(ByVal cycleName As String, ByRef fileIndex As String, ByRef cycleNumber As String)
        ' Without a hyphen both output arguments keep the values passed in.
        If cycleName.IndexOf("-") >= 0 Then
            fileIndex = cycleName.Substring(0, cycleName.IndexOf("-"))
            cycleNumber = cycleName.Substring(cycleName.IndexOf("-") + 1)
        End If
    End Sub

    Public Sub UpdateList()
        ' Column 1 holds the file, 2 the include state and 3 the cycle. Data rows start at 1.
        Dim gridSpin As Syncfusion.Windows.Forms.Grid.GridControl = _sensorgramForm.CycleSelectBox.SpinSelectorList
        Const columnFile As Integer = 1
        Const columnCycle As Integer = 3
        ' The grid is writable only during this refresh and is set back to read-only before
        ' EndUpdate.
        gridSpin.ReadOnly = False

        gridSpin.BeginUpdate()
        For gridRow As Integer = 1 To gridSpin.RowCount
            Dim fileNo As String = gridSpin(gridRow, columnFile).Text.Trim
            Dim cycleNo As String = gridSpin(gridRow, columnCycle).Text.Trim
            ' Rows with a blank file or cycle, or with no matching cycle, keep their current text.
            ' Non-numeric text makes CInt throw.
            If fileNo <> "" And cycleNo <> "" Then
                Dim cycle As CycleItem = _dataReader.GetCycle(CInt(fileNo), CInt(cycleNo))
                If Not cycle Is Nothing Then
                    If cycle.IsIncluded Then
                        gridSpin(gridRow, 2).CellValue = "Yes"
                    Else
                        gridSpin(gridRow, 2).CellValue = "No"
                    End If
                End If
            End If
        Next

        gridSpin.ReadOnly = True
        gridSpin.EndUpdate()
    End Sub

    ''' <summary>
    ''' change a arraylist to a strigncollection
    ''' </summary>
    ''' <param name="array">The arraylist</param>
    Friend Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As StringCollection
        Dim tempArray As New StringCollection
        ' Every element must be a String, or the loop throws InvalidCastException.
        For Each str As String In array
            tempArray.Add(str)
        Next
        Return tempArray
    End Function
#End Region

#Region "Print Support Procedure"
    Protected Overrides Sub Print(ByVal e As Solrato.Windows.Forms.ReportControl.PrepareReportSectionEventArgs)
        _sensorgramForm.Print(e)
    End Sub
#End Region

    Public Overrides Sub UpdatePrintSections()
        ClearAllPrintSections()
        AddPrintSection("Sensorgram", _className & ": " & _name, PrintInclusionStatus.AlwaysOn)
    End Sub

#Region "Help Method"
    Friend Shared Sub ShowHelpTopic(ByVal owner As Form, ByVal topic As HelpTopic, ByVal tutorial As String, ByVal openIfClosed As Boolean)
        Try
            ' Help topic names carry the same "Sensorgram_" prefix as HelpTopicToString. Errors go
            ' to the exception dialog instead of propagating.
            ShowHelpNavigator(owner, "Sensorgram_" + topic.ToString(), tutorial, openIfClosed)
        Catch Ex As Exception
            ExceptionManagement.ExceptionManager.Instance.ShowDialog(owner, Ex)
        End Try
    End Sub

    Friend Shared Function HelpTopicToString(ByVal topic As HelpTopic) As String
        Return "Sensorgram_" + topic.ToString()
    End Function
#End Region


End Class
