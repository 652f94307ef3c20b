Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports Solrato.Datascope
Imports Solrato.Data.EvaluationDataManagement
Imports S200 = Solrato.S200.Evaluation.Shared
Imports Solrato.XmlManagement
Imports Microsoft.VisualBasic
Imports Solrato.Windows.Forms.ReportControl
Imports System.Text
Imports System.Xml

Public Class ImmobilizedLigandsHandler
    Private Const COLUMN_SOLUTION As String = "Solution"

    Private Const XML_LIGANDS As String = "ligands"
    Private Const XML_LIGAND As String = "ligand"

#Region "Public methods."
    ''' <summary>
    ''' Print the table with data about immobilized ligand and flow cell/flow path.
    ''' </summary>
    Public Shared Sub PrintImmobilizedLigandsTable(ByVal immobilizedLigands As List(Of ImmobilizedLigand), ByVal e As PrepareReportSectionEventArgs)
        Dim dialog As New ImmobilizedLigandsTableDialog
        dialog.Init(immobilizedLigands, Nothing)
        dialog.Print(e)
    End Sub

    ''' <summary>
    ''' Update the keyword sample ligand values, with information from the immobilized ligand list.
    ''' </summary>
    Public Shared Sub UpdateSampleLigandKeyWord(ByVal dataReader As DataReader, ByVal dataModifier As KeywordTableDataModifier, ByVal immobilizedLigandList As List(Of ImmobilizedLigand))
        ' File numbers are 1-based, up to and including NumberOfResultFiles.
        For i As Integer = 1 To dataReader.NumberOfResultFiles
            ' flowcell and immobilized ligand for this file
            Dim _fileNum As Integer = i
            ' Keys are invariant flow cell numbers so they match the text before the dash in a
            ' curve's flow cell. ToDictionary throws if one file lists the same flow cell twice.
            Dim flowCellLigand As Dictionary(Of String, String) = immobilizedLigandList.Where(Function(m) m.FileNumber = _fileNum).ToDictionary(Function(s) s.FlowCell.ToString(NumberFormatInfo.InvariantInfo), Function(s) s.ImmobilizedLigand)
            ' Create selection of curves from this file.
            Dim ds As New DataSelection()
            ds.AddFileNumber(i)

            For Each cycleItem As CycleItem In dataReader.GetCycles(ds)
                ' Get all injection items in the cycle, sort in start time order
                Dim injList As IEnumerable(Of InjectionItem) = cycleItem.Injections.OfType(Of InjectionItem)().OrderBy(Function(inj) inj.StartTime)
                ' Get defined flowpaths 
                Dim nameAndFlowpath As Dictionary(Of String, String()) = CreateNameToFlowPathMap(cycleItem.CycleEvents)
                ' Loop through curves
                For Each curveItem As CurveItem In cycleItem.Curves
                    ' Example: curve flow cell "2-1" is matched as "2".
                    Dim flowCellNo As String = curveItem.FlowCell.Split("-"c)(0)
                    Dim ligand As String = String.Empty
                    If flowCellLigand.TryGetValue(flowCellNo, ligand) Then
                        ' Found matching flow cell for curve. Try to update sample and ligand
                        For Each injItem As InjectionItem In injList
                            Dim fpInterval As String() = Nothing
                            ' Look for matching flow path interval
                            If nameAndFlowpath.TryGetValue(injItem.Name, fpInterval) Then
                                ' the injection matches one flow path interval
                                If fpInterval.Any(Function(p) String.Equals(p, flowCellNo, StringComparison.Ordinal)) Then
                                    Select Case injItem.Type
                                        Case InjectionType.Blank
                                            ' Remove sample data
                                            Dim newKeyWordSample As KeywordItem = curveItem.GetKeyword(KeywordType.Sample, injItem.Name)
                                            ' The keyword is rewritten only when its value
                                            ' differs. It is removed and re-added with the same
                                            ' key and type so its value can change.
                                            If newKeyWordSample IsNot Nothing AndAlso Not String.Equals(ligand, newKeyWordSample.Value, StringComparison.Ordinal) Then
                                                dataModifier.RemoveKeyword(curveItem, newKeyWordSample.[Key])
                                                dataModifier.AddKeyword(curveItem, newKeyWordSample.[Key], ligand, newKeyWordSample.Type)
                                            End If
                                        Case InjectionType.Buffer
                                            ' Example: "Wash Buf" becomes "Wash_Buf_Solution",
                                            ' which is then looked up ignoring case.
                                            Dim keywordName As String = AddUnderscoreToInjectionName(injItem.Name) & COLUMN_SOLUTION
                                            Dim keyword As KeywordItem = curveItem.KeyWords.OfType(Of KeywordItem)().FirstOrDefault(Function(k) String.Equals(k.Key, keywordName, StringComparison.OrdinalIgnoreCase))
                                            If keyword IsNot Nothing Then
                                                ligand = keyword.Value
                                            End If
                                    End Select
                                End If
                            End If
                        Next
                    End If

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Save the immobilized ligand list to an XmlSection.
    ''' </summary>
    ''' <param name="immobilizedLigands">List of immobilized ligands.</param>
    ''' <returns>A filled XmlSection.</returns>
    Public Shared Function SaveImmobilizedLigands(ByVal immobilizedLigands As List(Of ImmobilizedLigand)) As XmlSection

        ' The root name must stay "ligands", because CreateImmobilizedLigandList recognises that
        ' name on load.
        Dim mySection As New XmlSection("<" & XML_LIGANDS & "></" & XML_LIGANDS & ">")

        ' A null list still yields an empty ligands section, which loads back as an empty list.
        If immobilizedLigands IsNot Nothing Then

            For Each ligand As ImmobilizedLigand In immobilizedLigands

                Dim subSection As New XmlSection("<" & XML_LIGAND & "></" & XML_LIGAND & ">")
                ligand.Save(subSection)
                mySection.AddChildSection(subSection)
            Next
        End If
        Return mySection

    End Function

    ''' <summary>
    ''' Create a list of immobilized ligands from an XmlSection.
    ''' </summary>
    ''' <param name="myXmlSection"></param>
    ''' <returns>List of immobilized ligands.</returns>
    Public Shared Function CreateImmobilizedLigandList(ByVal myXmlSection As XmlSection) As List(Of ImmobilizedLigand)
        Dim ligand As ImmobilizedLigand
        Dim ligandList As New List(Of ImmobilizedLigand)

        If myXmlSection IsNot Nothing Then
            ' Two layouts are accepted: the section is the ligands element itself, or it holds a
            ' ligands setting. Anything else, or a null section, gives an empty list.
            If myXmlSection.Root.Name = XML_LIGANDS Then
                If myXmlSection.HasChildNodes Then
                    For Each ligandNode As XmlNode In myXmlSection.GetChildNodes
                        ligand = New ImmobilizedLigand(ligandNode)
                        ligandList.Add(ligand)
                    Next
                End If
            ElseIf myXmlSection.ContainsSetting(XML_LIGANDS) Then
                For Each ligandNode As XmlNode In myXmlSection.GetChildNodes(XML_LIGANDS)
                    ligand = New ImmobilizedLigand(ligandNode)
                    ligandList.Add(ligand)
                Next
            End If

        End If

        Return ligandList

    End Function

    ''' <summary>
    ''' Get list of immobilized ligands for one run (one file).
    ''' </summary>
    ''' <param name="dataReader"></param>
    ''' <param name="fileNumber"></param>
    ''' <returns>List of immobilized ligands.</returns>
    Public Shared Function GetImmobilizedLigandsFromRun(ByVal dataReader As DataReader, ByVal fileNumber As Integer) As List(Of ImmobilizedLigand)
        Dim currentChipInformationItem As ChipInformation = dataReader.GetChipInformation(fileNumber)
        ' An undefined molecular weight becomes 0, not Nothing, so these ligands always save an MW
        ' attribute.
        Dim immobilizeLigandList As List(Of ImmobilizedLigand) = currentChipInformationItem.SpotInformations.OfType(Of SpotInformationItem)().[Select](Function(s) New ImmobilizedLigand(fileNumber, s.FlowCellNumber, s.LigandName, If(s.LigandMolecularWeightIsDefined, s.LigandMolecularWeight, 0))).ToList()
        Return immobilizeLigandList

    End Function

#End Region

#Region "Private methods."

    ''' <summary>
    ''' Only shared members are used, so instances are not created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Create a dictionary containing the name of an injection item as key and the defined flow paths as values.
    ''' Only relevant flow path interval have an entry in the map. 
    ''' </summary>
    ''' <param name="eventCollection">List of event describing the flow path used in the assay.</param>
    ''' <returns>Dictionary with defined flow paths</returns>
    Private Shared Function CreateNameToFlowPathMap(ByVal eventCollection As CycleEventItemCollection) As Dictionary(Of String, String())
        Dim currentFlowpath As String() = Nothing
        Dim nameAndFlowPath As New Dictionary(Of String, String())

        ' Events must be walked in time order. An injection takes the flow path set by the last
        ' event 27 before it. Injections before any event 27 get no entry.
        For Each cycleEvent As CycleEventItem In eventCollection.OfType(Of CycleEventItem)().OrderBy(Function(e) e.TimeInMilliseconds)

            If Not String.IsNullOrEmpty(cycleEvent.Parameters) Then
                Select Case cycleEvent.EventId
                    Case 27
                        ' Parameters are separated by semicolons, and only the first entry
                        ' starting with a lowercase "c" is used.
                        Dim strValue As String = cycleEvent.Parameters.Split(";"c).FirstOrDefault(Function(p) p.StartsWith("c", StringComparison.Ordinal))
                        If String.IsNullOrEmpty(strValue) Then
                            Continue For
                        End If
                        ' Example: the parameter "c1,2" gives {"1","2"}. Entries are compared
                        ' ordinally later, so "c1, 2" would yield " 2" and would not match flow
                        ' cell "2".
                        currentFlowpath = strValue.Substring(1).Split(","c)
                    Case 33
                        ' Only the first entry starting with a lowercase "i" names the injection.
                        Dim nameValue As String = cycleEvent.Parameters.Split(";"c).FirstOrDefault(Function(p) p.StartsWith("i", StringComparison.Ordinal))
                        If Not String.IsNullOrEmpty(nameValue) Then
                            Dim [name] As String = nameValue.Substring(1)
                            If Not String.IsNullOrEmpty(name) Then
                                ' The first mapping for a name wins, and later injections with the
                                ' same name are ignored. Names sharing a flow path share the same
                                ' array instance.
                                If currentFlowpath IsNot Nothing AndAlso Not nameAndFlowPath.ContainsKey(name) Then
                                    nameAndFlowPath.Add([name], currentFlowpath)
                                End If
                            End If
                        End If
                End Select
            End If
        Next

        Return nameAndFlowPath

    End Function


    Private Shared Function AddUnderscoreToInjectionName(ByVal injectionName As String) As String
        ' add underscore between process type and solution
        Dim index As Integer = InStr(injectionName, " ")
        Dim processType As String = Trim(injectionName.Substring(0, index))
        Dim solutionName As String = injectionName.Substring(index, injectionName.Length - index)
        Return processType & "_" & solutionName & "_"
    End Function

#End Region

End Class

''' <summary>
''' This class represents an immobilized ligand.
''' </summary>
Public Class ImmobilizedLigand
    Implements ICloneable

    Private Const XML_FILE As String = "File"
    Private Const XML_FLOWCELL As String = "FlowCell"
    Private Const XML_LIGAND As String = "Ligand"
    Private Const XML_MW As String = "MW"

    ''' <summary>
    ''' Gets or sets the number of file.
    ''' </summary>
    Public Property FileNumber As Integer

    ''' <summary>
    ''' Gets or sets the number of flow cell.
    ''' </summary>
    Public Property FlowCell As Integer

    ''' <summary>
    ''' Gets or sets the name of the immobilized ligand.
    ''' </summary>
    Public Property ImmobilizedLigand As String

    Public Property MW As Integer?

    ''' <summary>
    ''' Initializes a new instance of the ImmobilizedLigand class.
    ''' </summary>
    ''' <param name="fileNumber">The number of the file.</param>
    ''' <param name="flowCell">The flow cell number.</param>
    ''' <param name="immobilizedLigand">The name of the immobilized ligand.</param>
    Public Sub New(ByVal fileNumber As Integer, ByVal flowCell As Integer, ByVal immobilizedLigand As String, ByVal mw As Integer?)
        Me.FileNumber = fileNumber
        Me.FlowCell = flowCell
        Me.ImmobilizedLigand = immobilizedLigand
        Me.MW = mw
    End Sub

    Public Sub New(ByVal ligandNode As XmlNode)
        Me.FileNumber = CInt(ligandNode.Attributes(XML_FILE).Value)
        Me.FlowCell = CInt(ligandNode.Attributes(XML_FLOWCELL).Value)
        ' The name is stored as Base64 of its UTF-8 bytes, mirroring Save, so any characters
        ' survive as an attribute value. File, FlowCell and Ligand attributes must be present.
        Me.ImmobilizedLigand = Encoding.UTF8.GetString(Convert.FromBase64String(ligandNode.Attributes(XML_LIGAND).Value))

        ' this part is backwards compatible - a ligand can be saved without a MW
        ' so ligands that where saved from older s200 evaluations have to be handled
        Dim attr As XmlAttribute = ligandNode.Attributes(XML_MW)
        If attr Is Nothing Then
            Me.MW = Nothing
        Else
            ' The value is parsed with the invariant culture to match how Save writes it.
            Me.MW = Integer.Parse(attr.Value, NumberStyles.Integer, NumberFormatInfo.InvariantInfo)
        End If
    End Sub


    ''' <summary>
    ''' Save the immobilized ligand to the XmlSection.
    ''' </summary>
    ''' <param name="section">The XmlSection to store data in.</param>
    Public Sub Save(ByVal section As XmlSection)
        With section
            .AddAttribute(XML_FILE, Me.FileNumber.ToString(NumberFormatInfo.InvariantInfo))
            .AddAttribute(XML_FLOWCELL, Me.FlowCell.ToString(NumberFormatInfo.InvariantInfo))
            .AddAttribute(XML_LIGAND, Convert.ToBase64String(Encoding.UTF8.GetBytes(Me.ImmobilizedLigand)))
            ' MW is written only when set, so a missing value reads back as Nothing rather than 0.
            If Me.MW.HasValue Then
                .AddAttribute(XML_MW, Me.MW.Value.ToString(NumberFormatInfo.InvariantInfo))
            End If
        End With

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' All fields are values or immutable strings, so the clone is independent of the original.
        Return New ImmobilizedLigand(Me.FileNumber, Me.FlowCell, Me.ImmobilizedLigand, Me.MW)
    End Function
End Class
