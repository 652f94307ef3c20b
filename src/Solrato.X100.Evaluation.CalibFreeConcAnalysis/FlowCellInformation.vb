' Loads the configuration this analysis depends on: flow-cell dimensions for each instrument flow
' cell named in the result files, a table of water viscosity by temperature, the available
' concentration units and three numeric constants. The module's Initialize must run before its
' lookups, because the flow-cell table is Nothing until then. FlowCellInformation filters the
' shared IFC configuration section down to one flow-cell name and holds its heights, widths and
' lengths keyed by flow-cell number. ViscosityOfWater keeps one shared table that each Initialize
' call reloads.
Imports Solrato.ConceptManagement
Imports Solrato.CsvDataManagement
Imports Solrato.ConfigurationManagement
Imports Solrato.XmlManagement
Imports System.Globalization
Imports System.Xml
Imports Solrato.Math

Friend Module CalibrationFreeConcSettings
    ''' <summary>
    ''' Each call replaces the flow-cell table and reloads all other values. Result files are
    ''' indexed from 1 to NumberOfResultFiles.
    ''' </summary>
    Friend Sub Initialize(ByVal dataReader As Data.EvaluationDataManagement.DataReader)

        Dim ifcName As String = String.Empty
        Dim numberOfResultFiles As Integer = dataReader.NumberOfResultFiles
        _moreThanOneResultFile = numberOfResultFiles > 1

        _flowCellInformationHash = New Hashtable()

        For i As Integer = 1 To numberOfResultFiles

            ifcName = dataReader.GetEnvironmentVariableValue(i, Data.DataManagementBase.EnvironmentVariableKeys.InstrumentFlowCell)

            ' The same IFC section is fetched on every pass, and each FlowCellInformation picks
            ' out only the entries for its own name.
            Dim ifcSection As XmlSection = CType(ConfigurationManager.Instance.GetSection(_NODE_IFC), XmlSection) 'for each ifc

            ' The Boolean from Read is not checked, so a name with no matching configuration is
            ' still stored, and its dimension getters then return -1.
            Dim flowCellInfo As New FlowCellInformation(ifcName)
            flowCellInfo.Read(ifcSection)

            ' When several result files share a flow-cell name, the first parsed instance is kept
            ' and the later ones are discarded.
            If Not _flowCellInformationHash.ContainsKey(ifcName) Then
                _flowCellInformationHash.Add(ifcName, flowCellInfo)
            End If

        Next

        ViscosityOfWater.Read(CType(ConfigurationManager.Instance.GetSection(_NODE_VISCOSITYOFWATER), XmlSection))

        Dim dataModifierFilter As Data.EvaluationDataManagement.KeywordTableDataModifier = Nothing
        Dim filterFileName As String = String.Empty
        Dim associatedIcon As System.Drawing.Icon = Nothing

        ' A temporary KeywordTable is built with no icon, filter file or data modifier, only to
        ' read its list of available concentration units.
        Dim tmpConcentrationTable As New Data.EvaluationDataManagement.UI.KeywordTable _
                (associatedIcon, filterFileName, dataReader, dataModifierFilter, False)

        _concentrationUnits = New List(Of String)()

        For Each tmpConcUnit As String In tmpConcentrationTable.AvailableConcentrationUnits
            _concentrationUnits.Add(tmpConcUnit)
        Next

        Dim constantsSection As XmlSection = CType(ConfigurationManager.Instance.GetSection(_NODE_CONSTANTS), XmlSection) 'for constants

        ' Invariant culture makes "1.5E-3" parse the same way in every locale. A value that is not
        ' a valid number throws FormatException, which aborts Initialize after the flow-cell and
        ' viscosity tables have already been filled.
        _tcCalcConst1 = Double.Parse(constantsSection.GetChildren.Item(_NODE_TC_CALC_CONST1_VALUE), NumberStyles.Float, NumberFormatInfo.InvariantInfo)
        _tcCalcConst2 = Double.Parse(constantsSection.GetChildren.Item(_NODE_TC_CALC_CONST2_VALUE), NumberStyles.Float, NumberFormatInfo.InvariantInfo)
        _tcCalcConst3 = Double.Parse(constantsSection.GetChildren.Item(_NODE_TC_CALC_CONST3_VALUE), NumberStyles.Float, NumberFormatInfo.InvariantInfo)

    End Sub

    ''' <summary>
    ''' Matches the name exactly against the stored keys. When the name is unknown, it returns False
    ''' and leaves flowCellInfo unchanged.
    ''' </summary>
    Friend Function GetFlowCellInformation(ByVal ifcName As String, ByRef flowCellInfo As FlowCellInformation) As Boolean
        If _flowCellInformationHash.ContainsKey(ifcName) Then
            flowCellInfo = CType(_flowCellInformationHash.Item(ifcName), FlowCellInformation)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns -1 when the table has no entry for that exact integer temperature; there is no
    ''' interpolation.
    ''' </summary>
    Friend Function GetViscosityValueAtTemperature(ByVal temperature As Integer) As Double
        Return ViscosityOfWater.GetValueAtTemperature(temperature)
    End Function

    Private _moreThanOneResultFile As Boolean
    Friend ReadOnly Property MoreThanOneResultFile() As Boolean
        Get
            Return _moreThanOneResultFile
        End Get
    End Property

    Private _concentrationUnits As List(Of String)
    Friend ReadOnly Property ConcentrationUnits() As List(Of String)
        Get
            Return _concentrationUnits
        End Get
    End Property

    ''' <summary>
    ''' These unit strings come from resources and do not depend on the configuration read by
    ''' Initialize.
    ''' </summary>
    Friend ReadOnly Property ConcentrationUnit() As String
        Get
            Return My.Resources.UNIT_CONCENTRATION
        End Get
    End Property

    Friend ReadOnly Property DiffusionConstantUnit() As String
        Get
            Return My.Resources.UNIT_DIFFUSION_CONSTANT
        End Get
    End Property

    Friend ReadOnly Property FlowUnit() As String
        Get
            Return My.Resources.UNIT_FLOW
        End Get
    End Property

    Friend ReadOnly Property ChiSquareUnit() As String
        Get
            Return My.Resources.UNIT_CHI_SQUARE
        End Get
    End Property

    Friend ReadOnly Property TemperatureUnit() As String
        Get
            Return My.Resources.UNIT_TEMPERATURE
        End Get
    End Property

    Friend ReadOnly Property MWUnit() As String
        Get
            Return My.Resources.UNIT_MW
        End Get
    End Property

    Friend ReadOnly Property InitialRateUnit() As String
        Get
            Return My.Resources.UNIT_INITIAL_RATE
        End Get
    End Property

#Region "Empiric constant values"

    Private _tcCalcConst1 As Double

    Friend ReadOnly Property TcCalcConst1() As Double
        Get
            Return _tcCalcConst1
        End Get
    End Property

    Private _tcCalcConst2 As Double

    Friend ReadOnly Property TcCalcConst2() As Double
        Get
            Return _tcCalcConst2
        End Get
    End Property

    Private _tcCalcConst3 As Double

    Friend ReadOnly Property TcCalcConst3() As Double
        Get
            Return _tcCalcConst3
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Element names used to navigate the IFC and viscosity configuration sections, both here and
    ''' in the classes below.
    ''' </summary>
    Public Const _NODE_IFC As String = "IFC"
    Public Const _NODE_IFC_DATA As String = "IFCData"
    Public Const _NODE_IFC_NAME As String = "Name"
    Public Const _NODE_IFC_FLOWCELL As String = "FlowCell"
    Public Const _NODE_IFC_FLOWCELLS As String = "FlowCells"
    Public Const _NODE_IFC_FLOWCELL_NUMBER As String = "Number"
    Public Const _NODE_IFC_FLOWCELL_HEIGHT As String = "Height"
    Public Const _NODE_IFC_FLOWCELL_WIDTH As String = "Width"
    Public Const _NODE_IFC_FLOWCELL_LENGTH As String = "Length"

    Public Const _NODE_VISCOSITYOFWATER As String = "ViscosityOfWater"
    Public Const _NODE_VISCOSITY_VALUE As String = "Viscosity"

    Private Const _NODE_CONSTANTS As String = "Constants"
    Private Const _NODE_TC_CALC_CONST1_VALUE As String = "TcCalcConst1"
    Private Const _NODE_TC_CALC_CONST2_VALUE As String = "TcCalcConst2"
    Private Const _NODE_TC_CALC_CONST3_VALUE As String = "TcCalcConst3"

    ''' <summary>
    ''' Maps flow-cell name to FlowCellInformation; Nothing until Initialize runs.
    ''' </summary>
    Private _flowCellInformationHash As Hashtable

End Module

Public Class FlowCellInformation
    ''' <summary>
    ''' Read fills all three tables together with the same flow-cell numbers as keys, so their
    ''' counts are always equal.
    ''' </summary>
    Dim _flowCellHeightsHash As Hashtable
    Dim _flowCellWidthsHash As Hashtable
    Dim _flowCellLengthsHash As Hashtable

    Private _ifcName As String
    Friend Property IFCName() As String
        Get
            Return _ifcName
        End Get
        Set(ByVal value As String)
            _ifcName = value
        End Set
    End Property

    Public Sub New(ByVal ifcName As String)
        _ifcName = ifcName
        _flowCellHeightsHash = New Hashtable
        _flowCellWidthsHash = New Hashtable
        _flowCellLengthsHash = New Hashtable
    End Sub

    ''' <summary>
    ''' The guard compares the requested number with the table size. With cells 1, 2 and 3 stored,
    ''' the count is 3, so requests for 1 to 3 are looked up and a request for 4 returns -1. The
    ''' same rule applies to the width and length getters.
    ''' </summary>
    Friend Function GetFlowCellHeight(ByRef flowCell As Integer) As Double

        ' Catch configuration-file errors
        If _flowCellHeightsHash.Count >= flowCell Then
            Return CDbl(_flowCellHeightsHash(flowCell))
        Else
            Return -1
        End If

    End Function

    Friend Function GetFlowCellWidth(ByRef flowCell As Integer) As Double

        ' Catch configuration-file errors
        If _flowCellWidthsHash.Count >= flowCell Then
            Return CDbl(_flowCellWidthsHash(flowCell))
        Else
            Return -1
        End If

    End Function

    Friend Function GetFlowCellLength(ByRef flowCell As Integer) As Double

        ' Catch configuration-file errors
        If _flowCellLengthsHash.Count >= flowCell Then
            Return CDbl(_flowCellLengthsHash(flowCell))
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Scans the children of IFCData in document order. A Name whose trimmed text equals this
    ''' object's trimmed name turns collection on, and FlowCells elements after it are parsed. A
    ''' FlowCells element reached before any matching Name ends the scan, so the Name must come
    ''' first.
    ''' </summary>
    Friend Function Read(ByVal ifcSection As XmlSection) As Boolean
        Dim tmpFlowCellNode As XmlNode, tmpFlowCellProp As XmlNode
        Dim IsTheRightIFC As Boolean = False

        Dim tmpNumber As Integer = -1
        Dim tmpHeight As Double = -1
        Dim tmpLength As Double = -1
        Dim tmpWidth As Double = -1

        If Not ifcSection Is Nothing Then
            For Each node As XmlNode In ifcSection.GetChildNodes(_NODE_IFC_DATA)
                If node.Name = _NODE_IFC_NAME Then
                    If _ifcName.Trim = node.InnerText.Trim Then
                        IsTheRightIFC = True
                    End If
                ElseIf node.Name = _NODE_IFC_FLOWCELLS Then
                    If IsTheRightIFC Then
                        ' Values are reset before each FlowCell so that a property missing from
                        ' one cell stays -1 instead of carrying over from the previous cell.
                        tmpNumber = -1
                        tmpHeight = -1
                        tmpLength = -1
                        tmpWidth = -1
                        For Each tmpFlowCellNode In node.ChildNodes
                            If tmpFlowCellNode.Name = _NODE_IFC_FLOWCELL Then
                                tmpNumber = -1
                                tmpHeight = -1
                                tmpLength = -1
                                tmpWidth = -1
                                For Each tmpFlowCellProp In tmpFlowCellNode.ChildNodes
                                    Select Case tmpFlowCellProp.Name
                                        Case _NODE_IFC_FLOWCELL_NUMBER
                                            ' The parsed Double is written back into the Integer
                                            ' variable, so a fractional number is rounded. Text
                                            ' that cannot be parsed leaves -1.
                                            If Not Double.TryParse(tmpFlowCellProp.InnerText.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpNumber) Then
                                                tmpNumber = -1
                                            End If
                                        Case _NODE_IFC_FLOWCELL_HEIGHT
                                            If Not Double.TryParse(tmpFlowCellProp.InnerText.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpHeight) Then
                                                tmpHeight = -1
                                            End If
                                        Case _NODE_IFC_FLOWCELL_LENGTH
                                            If Not Double.TryParse(tmpFlowCellProp.InnerText.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpLength) Then
                                                tmpLength = -1
                                            End If
                                        Case _NODE_IFC_FLOWCELL_WIDTH
                                            If Not Double.TryParse(tmpFlowCellProp.InnerText.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, tmpWidth) Then
                                                tmpWidth = -1
                                            End If
                                    End Select
                                Next
                                ' A FlowCell with no valid positive Number is skipped entirely,
                                ' whereas missing or unparseable dimensions are stored as -1.
                                If tmpNumber > 0 Then
                                    ' Hashtable.Add throws ArgumentException on a key that already
                                    ' exists, so each Number may appear only once among the parsed
                                    ' cells.
                                    _flowCellHeightsHash.Add(tmpNumber, tmpHeight)
                                    _flowCellWidthsHash.Add(tmpNumber, tmpWidth)
                                    _flowCellLengthsHash.Add(tmpNumber, tmpLength)
                                End If
                            End If
                        Next
                    Else
                        Exit For
                    End If
                End If
            Next
        End If

        ' True only when at least one flow cell was stored.
        Return (_flowCellHeightsHash.Count > 0 And _flowCellWidthsHash.Count > 0 And _flowCellLengthsHash.Count > 0)
    End Function
End Class

''' <summary>
''' Holds one shared temperature-to-viscosity table and cannot be instantiated. The table stays
''' Nothing until Read has run.
''' </summary>
Public NotInheritable Class ViscosityOfWater
    Private Sub New()
    End Sub

    Private Shared _viscosityOfWaterHash As Hashtable

    ''' <summary>
    ''' The temperature is used as an exact integer key.
    ''' </summary>
    Friend Shared Function GetValueAtTemperature(ByVal temperature As Integer) As Double

        If _viscosityOfWaterHash.ContainsKey(temperature) Then
            Return CDbl(_viscosityOfWaterHash(temperature))
        Else
            Return -1
        End If

    End Function

    Friend Shared Function Read(ByVal viscositySection As XmlSection) As Boolean
        Dim key As Integer
        Dim value As Double
        Dim NoError As Boolean = True

        ' Clearing instead of reallocating the table means a repeated Initialize replaces the
        ' earlier values rather than adding to them.
        If IsNothing(_viscosityOfWaterHash) Then
            _viscosityOfWaterHash = New Hashtable
        Else
            _viscosityOfWaterHash.Clear()
        End If

        If Not viscositySection Is Nothing Then
            For Each node As XmlNode In viscositySection.GetChildNodes()
                ' The key is taken from the element name with "Viscosity" removed, so an element
                ' named Viscosity25 gives key 25. Any child whose remaining name is not an integer
                ' makes Int32.Parse throw, and a repeated key makes Add throw.
                key = Int32.Parse(node.Name.Replace(_NODE_VISCOSITY_VALUE, ""))
                ' An unparseable value is stored as -1 and makes Read return False, but loading
                ' continues with the remaining elements.
                If Not Double.TryParse(node.InnerText.Trim(), NumberStyles.Float, NumberFormatInfo.InvariantInfo, value) Then
                    value = -1
                    NoError = False
                End If
                _viscosityOfWaterHash.Add(key, value)
            Next
        End If

        Return NoError
    End Function
End Class
