' Holds the settings for adjusting sensorgram data as one mutable object exposed through
' IAdjustmentSettings. It covers the selected cycle types and cycle list, a group of
' blank-subtraction settings, and, for each of the axes X, Y and Y2, an adjustment type, an
' injection name and event, and a report point name. Every property is a plain field read and
' write with no validation or change notification. Values stay as set until overwritten, and
' callers decide in what order to fill them. The class also adds a fixed palette of twenty colors
' and a helper that builds a file-cycle label from a cycle item.
Imports System.Drawing
Imports Solrato.Data.EvaluationDataManagement

Friend Class AdjustmentSettings
Implements IAdjustmentSettings


#Region "Member variables"

    ''' <summary>
    ''' Created once with the object and never replaced. The read-only Cycles property hands out
    ''' this same list, so callers add and remove cycles directly in it, and every holder of these
    ''' settings sees those changes.
    ''' </summary>
    Private _cycles As New ArrayList
    Private _selectedCycleTypes As CycleASP
    ''' <summary>
    ''' Blank subtraction is described by this flag together with the mode, type, blank sample and
    ''' the cycle and curve names below. Nothing here checks that they agree, so the names may still
    ''' hold earlier values while the flag is False.
    ''' </summary>
    Private _blankSubtractionEnabled As Boolean
    Private _blankSubCycleName As String
    Private _blankSubCurveName As String
    Private _blankSubtractionMode As BlankSubtractionMode
    Private _blankType As BlankType

    Private _blankSample As String

    Private _blankSubtractionType As BlankSubtractionType
    ''' <summary>
    ''' X, Y and Y2 each get their own adjustment type, injection name, injection event and report
    ''' point name. These are held in parallel fields, so one axis can be changed without touching
    ''' the others.
    ''' </summary>
    Private _xAdjustmentType As SensorgramAdjustmentType
    Private _yAdjustmentType As SensorgramAdjustmentType
    Private _y2AdjustmentType As SensorgramAdjustmentType

    Private _xInjectionName As String
    Private _xInjectionEvent As InjectionEventType
    Private _yInjectionName As String
    Private _yInjectionEvent As InjectionEventType
    Private _y2InjectionName As String
    Private _y2InjectionEvent As InjectionEventType

    Private _xReportPointName As String
    Private _yReportPointName As String
    Private _y2ReportPointName As String
    ''' <summary>
    ''' Twenty fixed colors in a set order. Colors returns this array itself rather than a copy, so
    ''' writing to an element through that property changes the palette for this instance.
    ''' </summary>
    Private _colors() As Color = New Color() {Color.Red, Color.ForestGreen, Color.Blue, _
                                               Color.Magenta, Color.DarkTurquoise, Color.Goldenrod, _
                                               Color.DarkGray, Color.DarkMagenta, Color.LimeGreen, _
                                               Color.Tomato, Color.BlueViolet, Color.Firebrick, _
                                               Color.Violet, Color.DarkSlateGray, Color.Chocolate, _
                                               Color.MediumOrchid, Color.Maroon, Color.CornflowerBlue, _
                                               Color.MediumVioletRed, Color.YellowGreen}
#End Region

#Region "Properties"
    ''' <summary>
    ''' Like every property here, a direct field read and write. Enum fields start at the enum's
    ''' zero value and string fields at Nothing until they are set.
    ''' </summary>
    Friend Property SelectedCycleTypes() As CycleASP Implements IAdjustmentSettings.SelectedCycleTypes
        Get
            Return _selectedCycleTypes
        End Get
        Set(ByVal Value As CycleASP)
            _selectedCycleTypes = Value
        End Set
    End Property

    Friend Property BlankSubtractionEnabled() As Boolean Implements IAdjustmentSettings.BlankSubtractionEnabled
        Get
            Return _blankSubtractionEnabled
        End Get
        Set(ByVal Value As Boolean)
            _blankSubtractionEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only only in that the list cannot be swapped for another. Its contents stay open to
    ''' change by any caller.
    ''' </summary>
    Friend ReadOnly Property Cycles() As ArrayList Implements IAdjustmentSettings.Cycles
        Get
            Return _cycles
        End Get
    End Property

    ''' <summary>
    ''' The three report point names are free strings, and nothing in this class checks them against
    ''' the cycle data.
    ''' </summary>
    Friend Property XReportPointName() As String Implements IAdjustmentSettings.XReportPointName
        Get
            Return _xReportPointName
        End Get
        Set(ByVal Value As String)
            _xReportPointName = Value
        End Set
    End Property

    Friend Property YReportPointName() As String Implements IAdjustmentSettings.YReportPointName
        Get
            Return _yReportPointName
        End Get
        Set(ByVal Value As String)
            _yReportPointName = Value
        End Set
    End Property

    Friend Property Y2ReportPointName() As String Implements IAdjustmentSettings.Y2ReportPointName
        Get
            Return _y2ReportPointName
        End Get
        Set(ByVal Value As String)
            _y2ReportPointName = Value
        End Set
    End Property
    ''' <summary>
    ''' Each axis pairs an injection event with an injection name. The two are stored independently,
    ''' so either may be left at its default while the other is set.
    ''' </summary>
    Friend Property XInjectionEvent() As InjectionEventType Implements IAdjustmentSettings.XInjectionEvent
        Get
            Return _xInjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _xInjectionEvent = Value
        End Set
    End Property
    Friend Property YInjectionEvent() As InjectionEventType Implements IAdjustmentSettings.YInjectionEvent
        Get
            Return _yInjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _yInjectionEvent = Value
        End Set
    End Property
    Friend Property Y2InjectionEvent() As InjectionEventType Implements IAdjustmentSettings.Y2InjectionEvent
        Get
            Return _y2InjectionEvent
        End Get
        Set(ByVal Value As InjectionEventType)
            _y2InjectionEvent = Value
        End Set
    End Property
    Friend Property XInjectionName() As String Implements IAdjustmentSettings.XInjectionName
        Get
            Return _xInjectionName
        End Get
        Set(ByVal Value As String)
            _xInjectionName = Value
        End Set
    End Property
    Friend Property YInjectionName() As String Implements IAdjustmentSettings.YInjectionName
        Get
            Return _yInjectionName
        End Get
        Set(ByVal Value As String)
            _yInjectionName = Value
        End Set
    End Property
    Friend Property Y2InjectionName() As String Implements IAdjustmentSettings.Y2InjectionName
        Get
            Return _y2InjectionName
        End Get
        Set(ByVal Value As String)
            _y2InjectionName = Value
        End Set
    End Property

    ''' <summary>
    ''' Each axis's adjustment type is stored apart from its injection and report point fields, and
    ''' setting it neither clears nor changes them.
    ''' </summary>
    Friend Property XAdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.XAdjustmentType
        Get
            Return _xAdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _xAdjustmentType = Value
        End Set
    End Property

    Friend Property YAdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.YAdjustmentType
        Get
            Return _yAdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _yAdjustmentType = Value
        End Set
    End Property

    Friend Property Y2AdjustmentType() As SensorgramAdjustmentType Implements IAdjustmentSettings.Y2AdjustmentType
        Get
            Return _y2AdjustmentType
        End Get
        Set(ByVal Value As SensorgramAdjustmentType)
            _y2AdjustmentType = Value
        End Set
    End Property

    Friend Property BlankSubCurveName() As String Implements IAdjustmentSettings.BlankSubCurveName
        Get
            Return _blankSubCurveName
        End Get
        Set(ByVal Value As String)
            _blankSubCurveName = Value
        End Set
    End Property

    ''' <summary>
    ''' Mode, subtraction type and blank type are three separate enums, and no combination of them
    ''' is rejected here.
    ''' </summary>
    Friend Property BlankSubtractionMode() As BlankSubtractionMode Implements IAdjustmentSettings.BlankSubtractionMode
        Get
            Return _blankSubtractionMode
        End Get
        Set(ByVal Value As BlankSubtractionMode)
            _blankSubtractionMode = Value
        End Set
    End Property

    Friend Property BlankSubtractionType() As BlankSubtractionType Implements IAdjustmentSettings.BlankSubtractionType
        Get
            Return _blankSubtractionType
        End Get
        Set(ByVal Value As BlankSubtractionType)
            _blankSubtractionType = Value
        End Set
    End Property

    Friend Property BlankType() As BlankType Implements IAdjustmentSettings.BlankType
        Get
            Return _blankType
        End Get
        Set(ByVal Value As BlankType)
            _blankType = Value
        End Set
    End Property

    Friend Property BlankSample() As String Implements IAdjustmentSettings.BlankSample
        Get
            Return _blankSample
        End Get
        Set(ByVal Value As String)
            _blankSample = Value
        End Set
    End Property

    Friend Property BlankSubCycleName() As String Implements IAdjustmentSettings.BlankSubCycleName
        Get
            Return _blankSubCycleName
        End Get
        Set(ByVal Value As String)
            _blankSubCycleName = Value
        End Set
    End Property

    ''' <summary>
    ''' Not part of IAdjustmentSettings, so only code holding this class itself, rather than the
    ''' interface, can reach the palette.
    ''' </summary>
    Friend ReadOnly Property Colors() As Color()
        Get
            Return _colors
        End Get
    End Property

    ''' <summary>
    ''' Joins the cycle's file number and cycle number with a hyphen, each converted with CStr. For
    ''' example, file 3 and cycle 12 give "3-12". The cycle must not be Nothing, or reading its
    ''' members throws a NullReferenceException.
    ''' </summary>
    Friend Function GetFileAndCycleNumber(ByVal cycle As CycleItem) As String Implements IAdjustmentSettings.GetFileAndCycleNumber
        Return CStr(cycle.FileNumber) & "-" & CStr(cycle.CycleNumber)
    End Function
#End Region

End Class
