' Four classes live here. ColorByItem holds one value of a color-by grouping (a number, a text, a
' file/cycle pair or undefined) and gives it an order, an equality test and a text form; two
' shared strings control how file/cycle and undefined values print. VariableItems maps display
' names of curve keywords to their real names and keyword types, fills itself from curves fetched
' through a DataReader, and shortens sample keywords to display names. CustomReportPointsHandler
' creates the custom report points form, shows it and routes its help events;
' EditCustomReportPoints must run before ShowCustomReportPoints. EnvironmentVariableCollection
' keeps key=value strings in memory and loads and saves them as one "Environment" stream through
' Bdata2 calls.
Imports Solrato.X100.Evaluation.Shared
Imports System.Text
Imports Solrato.Data.EvaluationDataManagement
Imports Solrato.Data.DataManagementBase
Imports Solrato.X100.SharedModules
Imports Solrato.Framework
Imports System.IO
Imports Solrato.Data.EvaluationDataManagement.UI
Imports Solrato.X100.ProjectManagement
Imports Solrato.X100.DatabaseInterface
Imports System.Linq

#Region " Class ColorByItem "
''' <summary>
''' A class used with color by. Represents a possible value of a color by
''' </summary>
Public Class ColorByItem
    Implements IComparable

    '*** shared fields ***'
    Private Shared _fileCycleSeparator As String
    ''' <summary>
    ''' Shared by every instance: ToString returns this for Undefined items and puts the separator
    ''' above between file and cycle. Both stay Nothing until they are set through the shared
    ''' properties.
    ''' </summary>
    Private Shared _undefinedName As String

    '*** private fields ***'
    ' type information + value
    Private _type As ColorByType
    ''' <summary>
    ''' Only the field that matches _type carries meaning; the others keep their defaults (0 or
    ''' Nothing). CompareTo and Equals read only the field of the active type.
    ''' </summary>
    Private _numeric As Double
    Private _text As String
    Private _file As Integer
    Private _cycle As Integer

    ''' <summary>
    ''' The caller's object attached to this value; CompareTo and Equals ignore it.
    ''' </summary>
    Private _item As Object

#Region " Constructors "
    ''' <summary>
    ''' Creates an empty color by item
    ''' </summary>
    ''' <param name="item">The item belonging to the colorby</param>
    Public Sub New(ByVal item As Object)
        _item = item
        _type = ColorByType.Undefined
    End Sub

    ''' <summary>
    ''' Creates a numeric color by item
    ''' </summary>
    ''' <param name="numeric">the numeric</param>
    ''' <param name="item">The item belonging to the colorby</param>
    Public Sub New(ByVal numeric As Double, ByVal item As Object)
        ' An Integer value with an item resolves to this overload by widening to Double, because
        ' the file/cycle overload needs three arguments.
        _numeric = numeric
        _item = item
        _type = ColorByType.Numeric
    End Sub

    ''' <summary>
    ''' Creates a text color by item
    ''' </summary>
    ''' <param name="text">the text value</param>
    ''' <param name="item">The item belonging to the colorby</param>
    Public Sub New(ByVal text As String, ByVal item As Object)
        _text = text
        _item = item
        _type = ColorByType.Text
    End Sub

    ''' <summary>
    ''' Creates a file/cycle color by item
    ''' </summary>
    ''' <param name="file">the file value</param>
    ''' <param name="cycle">the cycle value</param>
    ''' <param name="item">The item belonging to the colorby</param>
    Public Sub New(ByVal file As Integer, ByVal cycle As Integer, ByVal item As Object)
        _file = file
        _cycle = cycle
        _item = item
        _type = ColorByType.FileAndCycle
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Get the color by type
    ''' </summary>
    Public ReadOnly Property ColorByType() As ColorByType
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' get text
    ''' </summary>
    Public ReadOnly Property Text() As String
        Get
            Return _text
        End Get
    End Property

    ''' <summary>
    ''' get numeric
    ''' </summary>
    Public ReadOnly Property Numeric() As Double
        Get
            Return _numeric
        End Get
    End Property

    ''' <summary>
    ''' get file
    ''' </summary>
    Public ReadOnly Property File() As Integer
        Get
            Return _file
        End Get
    End Property

    ''' <summary>
    ''' get cycle
    ''' </summary>
    Public ReadOnly Property Cycle() As Integer
        Get
            Return _cycle
        End Get
    End Property

    ''' <summary>
    ''' Get the color by item
    ''' </summary>
    Public ReadOnly Property Item() As Object
        Get
            Return _item
        End Get
    End Property

    ''' <summary>
    ''' Set or get the file cycle separator
    ''' </summary>
    Public Shared Property FileCycleSeparator() As String
        Get
            Return ColorByItem._fileCycleSeparator
        End Get
        Set(ByVal Value As String)
            ColorByItem._fileCycleSeparator = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get the undefined name
    ''' </summary>
    Public Shared Property UnDefinedName() As String
        Get
            Return ColorByItem._undefinedName
        End Get
        Set(ByVal Value As String)
            ColorByItem._undefinedName = Value
        End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Compare to another color by item
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Same-type values compare by value. Undefined sorts after every defined value. File/cycle
        ' compares file first, then cycle: 2/5 against 2/7 gives -1, and 3/1 against 2/9 gives 1.
        ' Mixed defined types such as Numeric against Text leave the inner Select without a
        ' Return, so the function returns the Integer default 0. A non-ColorByItem argument also
        ' gives 0.
        If TypeOf obj Is ColorByItem Then
            Dim item As ColorByItem = CType(obj, ColorByItem)

            Select Case _type
                Case ColorByType.Numeric
                    Select Case item._type
                        Case ColorByType.Numeric
                            Return _numeric.CompareTo(item._numeric)
                        Case ColorByType.Undefined
                            Return -1
                    End Select

                Case ColorByType.Text
                    Select Case item._type
                        Case ColorByType.Text
                            ' String.CompareTo uses the current culture's rules, so text order can
                            ' differ between cultures.
                            Return _text.CompareTo(item._text)
                        Case ColorByType.Undefined
                            Return -1
                    End Select

                Case ColorByType.FileAndCycle
                    Select Case item._type
                        Case ColorByType.FileAndCycle
                            If _file <> item.File Then
                                Return _file.CompareTo(item.File)
                            Else
                                Return _cycle.CompareTo(item.Cycle)
                            End If
                        Case ColorByType.Undefined
                            Return -1
                    End Select

                ' Undefined against Undefined gives 0 and against any defined value gives 1. This
                ' mirrors the -1 the defined side returns, so both directions of a comparison
                ' agree.
                Case ColorByType.Undefined
                    Select Case item._type
                        Case ColorByType.Undefined
                            Return 0
                        Case Else
                            Return 1
                    End Select
            End Select
        End If
    End Function

    ''' <summary>
    ''' Tests if this color by item is equal to te given object  
    ''' </summary>
    ''' <param name="obj">The object to test with</param>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        ' both the same type or at least compatible
        If obj Is Nothing OrElse Not (Me.GetType Is obj.GetType) Then
            ' The runtime types must match exactly, so an instance of a derived class never equals
            ' a plain ColorByItem.
            Return False
        End If

        Dim item As ColorByItem = CType(obj, ColorByItem)

        ' both the same type
        If _type <> item._type Then
            Return False
        End If

        ' obtain the correct value
        Select Case _type
            Case ColorByType.Numeric
                If _numeric <> item._numeric Then
                    Return False
                End If
            Case ColorByType.Text
                If _text <> item._text Then
                    Return False
                End If
            Case ColorByType.FileAndCycle
                If _file <> item._file Or _cycle <> item._cycle Then
                    Return False
                End If
        End Select

        ' Reached when the active value matched. Two Undefined items always get here, which agrees
        ' with CompareTo returning 0 for them.
        Return True
    End Function

    Public Overrides Function ToString() As String
        Select Case _type
            Case ColorByType.FileAndCycle
                ' File 3 and cycle 12 with separator "/" print "3/12". While the separator is
                ' still Nothing, & treats it as empty and gives "312".
                Return Me._file.ToString & _fileCycleSeparator & Me._cycle.ToString
            Case ColorByType.Numeric
                ' Current-culture formatting, so 1.5 prints as "1,5" under a culture that uses a
                ' comma for decimals.
                Return Me._numeric.ToString(System.Globalization.NumberFormatInfo.CurrentInfo)
            Case ColorByType.Text
                Return Me._text
            Case ColorByType.Undefined
                Return _undefinedName
        End Select

        ' Reached only when _type holds a value outside the four handled cases.
        Return ""

    End Function
#End Region

End Class
#End Region

''' <summary>
''' Keyword variables are kept in three tables that AddVariable, RemoveVariable and Clear update
''' together: display name to real name, display names in insertion order, and real name to keyword
''' type.
''' </summary>
Public Class VariableItems
    Implements IComparable, ICloneable

#Region " Constructor "
    Public Sub New()
    End Sub
#End Region

#Region " Fields "
    Private _variables As New Hashtable
    ''' <summary>
    ''' Keeps the display names in the order they were added, because the Hashtable has no order.
    ''' GetDisplayNames and Clone rely on this order.
    ''' </summary>
    Private _variablesAsArrayList As New ArrayList
    ''' <summary>
    ''' Keyed by real name, not display name, so lookups here need GetRealName first.
    ''' </summary>
    Private _variablesKeyWordTypes As New Hashtable
    ''' <summary>
    ''' Real names that start with this prefix count as sample keywords. RetrieveDisplayName
    ''' shortens them, and VerifyKeywordIsInFirstsampleInjection tests them against the first sample
    ''' injection.
    ''' </summary>
    Private _SAMPLE As String = "Sample_"
    ''' <summary>
    ''' Appended to _SAMPLE, this forms the keyword key "Sample_2_Sample" that
    ''' MultipleSampleInjections looks for.
    ''' </summary>
    Private _SECOND_SAMPLE As String = "2_Sample"
#End Region

#Region " Properties "
    ''' <summary>
    ''' Returns the live table, so changes made by the caller alter this object.
    ''' </summary>
    Public ReadOnly Property GetKeyWordTypes() As Hashtable
        Get
            Return _variablesKeyWordTypes
        End Get
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' A linear search of the display-name list; the argument is compared as a display name.
    ''' </summary>
    Public ReadOnly Property Contains(ByVal item As Object) As Boolean
        Get
            Return _variablesAsArrayList.Contains(item)
        End Get
    End Property

    Public Function GetKeyWordType(ByVal key As String) As KeywordType
        If _variablesKeyWordTypes.Contains(key) Then
            Return CType(_variablesKeyWordTypes.Item(key), KeywordType)
        Else
            ' A missing key returns Nothing, converted to KeywordType's default.
            Return Nothing
        End If
    End Function

    Public Sub Clear()
        _variables.Clear()
        _variablesAsArrayList.Clear()
        _variablesKeyWordTypes.Clear()
    End Sub

    Public Sub RemoveVariable(ByVal displayName As String)
        ' The keyword type registered under the real name is removed as well.
        Dim realName As String = CStr(_variables(displayName))
        ' An unknown display name yields Nothing here. Hashtable.Remove and ArrayList.Remove
        ' ignore missing entries, so removing an unknown name changes nothing.
        If realName IsNot Nothing Then
            _variablesKeyWordTypes.Remove(realName)
        End If
        _variables.Remove(displayName)
        _variablesAsArrayList.Remove(displayName)
    End Sub

    Public Function GetRealName(ByVal displayName As String) As String
        ' Returns Nothing for an unknown display name, because the Hashtable indexer yields
        ' Nothing for a missing key.
        Return CStr(_variables(displayName))
    End Function

    Public Function GetDisplayNames() As ArrayList
        Return _variablesAsArrayList
    End Function

    ''' <summary>
    ''' Hashtable.Add throws on a duplicate key. A duplicate display name throws before anything is
    ''' stored. A duplicate real name under a new display name throws at the third Add, after the
    ''' first two tables were already updated.
    ''' </summary>
    Public Sub AddVariable(ByVal realName As String, ByVal displayName As String, ByVal keyWordType As KeywordType)
        _variables.Add(displayName, realName)
        _variablesAsArrayList.Add(displayName)
        _variablesKeyWordTypes.Add(realName, keyWordType)
    End Sub

    ''' <summary>
    ''' Fetches the named curves and walks every keyword of each. A keyword is added only if its
    ''' display name is not present yet. When the curve has a first sample injection name, a sample
    ''' keyword must also match that injection.
    ''' </summary>
    Public Sub PopulateVariablesForSelectedCurves(ByVal mySelectedCurveNames As List(Of String), ByVal myDataReader As DataReader)
        Dim mySelection As New DataSelection
        Dim keyWordCollection As New KeywordItemCollection
        mySelection.AddCurve(mySelectedCurveNames)

        For Each aCurveItem As CurveItem In myDataReader.GetCurves(mySelection)
            keyWordCollection = aCurveItem.KeyWords

            For Each keyword As KeywordItem In keyWordCollection
                ' Different real names can share a display name: "Sample_1_Area" and
                ' "Sample_2_Area" both become "Area". Only the first one met is added, and the
                ' later one is skipped rather than making AddVariable throw.
                If Not _variables.Contains(RetrieveDisplayName(keyword.Key)) Then
                    If String.IsNullOrEmpty(aCurveItem.FirstSampleInjectionName) Then
                        Me.AddVariable(keyword.Key, RetrieveDisplayName(keyword.Key), keyword.Type)
                    Else
                        If VerifyKeywordIsInFirstsampleInjection(keyword.Key, aCurveItem) Then
                            Me.AddVariable(keyword.Key, RetrieveDisplayName(keyword.Key), keyword.Type)
                        End If
                    End If
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Non-sample keywords always pass. A sample keyword passes only if its real name contains the
    ''' spot name, with spaces turned into underscores and the name cut at '#'. An empty spot name
    ''' returns False.
    ''' </summary>
    Private Function VerifyKeywordIsInFirstsampleInjection(ByVal keywordRealName As String, ByVal curve As CurveItem) As Boolean
        Dim firstSampleSpotName As String
        firstSampleSpotName = curve.FirstSampleInjectionName
        If firstSampleSpotName Is Nothing OrElse firstSampleSpotName = "" Then
            Return False
        End If
        firstSampleSpotName = firstSampleSpotName.Replace(" ", "_")
        If keywordRealName.StartsWith(_SAMPLE) Then
            If firstSampleSpotName.Contains("#") Then
                ' The name is cut at the '#', together with one underscore just before it, so
                ' "Spot A #2" becomes "Spot_A_#2" and is cut to "Spot_A".
                Dim hashIndex As Integer = firstSampleSpotName.IndexOf("#")
                ' The hashIndex > 0 guard keeps hashIndex - 1 in range when '#' is the first
                ' character. Substring(0, 0) then gives "", and Contains("") is True, so every
                ' sample keyword passes.
                If hashIndex > 0 AndAlso firstSampleSpotName(hashIndex - 1) = "_"c Then
                    hashIndex -= 1
                End If
                firstSampleSpotName = firstSampleSpotName.Substring(0, hashIndex)
            End If
            ' A plain substring test: keyword "Sample_1_Spot_A" contains "Spot_A" and passes.
            If keywordRealName.Contains(firstSampleSpotName) Then
                Return True
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' InStr returns a 1-based position, which equals the 0-based index of the character after that
    ''' underscore. For "Sample_1_Area" the second underscore is at 9, so Substring(9, 4) gives
    ''' "Area". If there is no second underscore, InStr returns 0 and the whole real name comes
    ''' back, e.g. "Sample_Area".
    ''' </summary>
    Public Function RetrieveDisplayName(ByVal realName As String) As String
        If realName.StartsWith(_SAMPLE) Then
            Dim index1 As Integer
            Dim length As Integer
            length = realName.Length
            index1 = InStr(realName, "_")
            index1 = InStr(index1 + 1, realName, "_")
            Return realName.Substring(index1, length - index1)
        Else
            Return realName
        End If
    End Function

    ''' <summary>
    ''' Keeps only the one character after the first underscore as a suffix. "Sample_2_Area" gives
    ''' "Area_2", and "Sample_12_Area" gives "Area_1". Without a second underscore, index1 becomes
    ''' 0, so "Sample_Area" gives "Sample_Area_A".
    ''' </summary>
    Public Function RetrieveMultipleSampleDisplayName(ByVal realName As String) As String
        If realName.StartsWith(_SAMPLE) Then
            Dim index1 As Integer
            Dim length As Integer
            length = realName.Length
            index1 = InStr(realName, "_")
            'get the secondSample number from the realname
            Dim secondSample As String = realName.Substring(index1, 1)
            'compute the displayname
            index1 = InStr(index1 + 1, realName, "_")
            Return realName.Substring(index1, length - index1) + "_" + secondSample
        Else
            Return realName
        End If
    End Function

    Private Function ConvertArrayListToStringArrayList(ByVal array As ArrayList) As Specialized.StringCollection
        Dim newArray As New Specialized.StringCollection
        For Each item As String In array
            newArray.Add(item)
        Next
        Return newArray
    End Function

    ''' <summary>
    ''' Returns True at the first selected curve that has the "Sample_2_Sample" keyword and whose
    ''' value from GetKeyword(KeywordType.Text) differs from the name of CycleASP.NON. Returns False
    ''' if no curve qualifies or the selection is empty.
    ''' </summary>
    Public Function MultipleSampleInjections(ByVal mySelectedCurveNames As List(Of String), ByVal myDataReader As DataReader) As Boolean
        Dim mySelection As New DataSelection
        Dim keyWordCollection As New KeywordItemCollection
        mySelection.AddCurve(mySelectedCurveNames)
        For Each aCurveItem As CurveItem In myDataReader.GetCurves(mySelection)
            'Look for samples without number
            If aCurveItem.KeyWords.ContainsKey(CStr(_SAMPLE + _SECOND_SAMPLE)) Then
                'Test for not void
                If aCurveItem.GetKeyword(KeywordType.Text).Value <> CycleASP.NON.ToString Then
                    Return True
                End If
            End If
        Next
        Return False

    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

    End Function

    ''' <summary>
    ''' Rebuilds the copy through AddVariable in display-name order. The copy gets its own tables in
    ''' the same order, and each keyword type is looked up by real name.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newItems As New VariableItems
        For Each displayName As String In _variablesAsArrayList
            newItems.AddVariable(CStr(_variables(displayName)), displayName, GetKeyWordType(CStr(_variables(displayName))))
        Next
        Return newItems
    End Function

#End Region

End Class

''' <summary>
''' Responsible for handling custom report points
''' </summary>
Public Class CustomReportPointsHandler

#Region " Fields "
    'the custom report points form
    Private WithEvents _customReportPoints As UI.CustomReportPoints
#End Region

#Region " Methods "
    ''' <summary>
    ''' Create the form for editing CustomReportPoints
    ''' </summary>
    ''' <param name="dataReader">Datareader object</param>
    ''' <param name="customRptDataModifier">customRptDataModifier object</param>
    ''' <param name="customReportPoints">CustomReportPoints as text</param>
    ''' <returns>new CustomReportPoints form</returns>
    Friend Function EditCustomReportPoints(ByVal dataReader As DataReader, ByVal customRptDataModifier As CustomRptDataModifier, ByVal customReportPoints As String) As UI.CustomReportPoints
        ' Each call replaces the form held in the WithEvents field. Help events are then handled
        ' only for the newest form, and ShowCustomReportPoints shows that form.
        _customReportPoints = New UI.CustomReportPoints(dataReader, customRptDataModifier, customReportPoints)
        Return _customReportPoints
    End Function

    ''' <summary>
    ''' Show the custom report point form
    ''' </summary>
    ''' <param name="parent">The parent form</param>
    ''' <param name="warningMessage">The warning to be shown</param>
    ''' <returns>Yes or No, depending on the result of the dialog</returns>
    Friend Function ShowCustomReportPoints(ByVal parent As Form, ByVal warningMessage As String) As Boolean
        ' Needs EditCustomReportPoints first; until then the field is Nothing and this call throws
        ' a NullReferenceException.
        Return _customReportPoints.ShowDialog(parent, warningMessage)
    End Function

    ''' <summary>
    ''' Delete all custom report points
    ''' </summary>
    ''' <returns>
    ''' True if the delete was successful, false if the user cancels the delete.
    ''' </returns>
    ''' <param name="parent">the parent form</param>
    Friend Function DeleteAllCustomReportPoints(ByVal parent As Form) As Boolean
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps each help topic to a help key and passes that key as both key arguments. Topics other
    ''' than the two listed are ignored.
    ''' </summary>
    Private Sub _customReportPoints_ShowCustomReportPointsHelpTopic(ByVal owner As System.Windows.Forms.Form, ByVal helpTopic As Solrato.Data.EvaluationDataManagement.UI.CustomReportPointsHelpTopic, ByVal fromButton As Boolean) Handles _customReportPoints.ShowCustomReportPointsHelpTopic
        Select Case helpTopic
            Case Solrato.Data.EvaluationDataManagement.UI.CustomReportPointsHelpTopic.CustomReportPoints
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_CustomRptList", "DataManagement_CustomRptList", fromButton)
            Case Solrato.Data.EvaluationDataManagement.UI.CustomReportPointsHelpTopic.Settings
                EvaluationItemBase.ShowHelpNavigator(owner, "DataManagement_CustomRptSettings", "DataManagement_CustomRptSettings", fromButton)
        End Select
    End Sub
#End Region

End Class

''' <summary>
''' Keys are the EnvironmentVariableKey text, optionally followed by an index with no separator, so
''' key text "Width" with index 3 is stored as "Width3".
''' </summary>
Friend Class EnvironmentVariableCollection

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Opens BDataX evaluation
    ''' </summary>
    ''' <param name="storageHandle"></param>
    ''' <remarks></remarks>
    Friend Sub Open(ByVal storageHandle As Integer)
        Dim errorCode As Integer
        Dim storageSize As Integer

        Const keyToStoreVariables As String = "Environment"

        ' If the size query returns -42, Open returns without reading or throwing. Any other
        ' nonzero code throws. Existing entries are never cleared here.
        errorCode = Bdata2.dStmGetSize(storageHandle, keyToStoreVariables, storageSize)
        If Not errorCode = -42 Then

            If errorCode = 0 Then

                ' Space gives a buffer of storageSize + 1 blank characters for dStmLoad to fill.
                ' The result is then cut back to storageSize characters.
                Dim readBuffer As String = Space(storageSize + 1)
                errorCode = Bdata2.dStmLoad(storageHandle, keyToStoreVariables, readBuffer, readBuffer.Length, storageSize)
                If errorCode <> 0 Then
                    Throw New BDataException(errorCode, "dStmLoad")
                Else
                    readBuffer = readBuffer.Substring(0, storageSize)

                    'Will take the evaluation's informations.
                    Dim newLinePosition As Integer
                    ' Splits on LF only, matching the separator Save writes. Empty lines from a
                    ' trailing LF are skipped below.
                    Dim evalLines() As String = readBuffer.Split(ControlChars.Lf)
                    Dim newLine As String
                    For Each newLine In evalLines
                        If newLine.Length > 0 Then
                            ' The line splits at the first '=', so "Path=a=b" gives key "Path" and
                            ' value "a=b". A non-empty line without '=' makes IndexOf return -1,
                            ' and Substring(0, -1) then throws ArgumentOutOfRangeException.
                            newLinePosition = newLine.IndexOf("=")
                            ' Dictionary.Add throws on a duplicate key. That covers a key repeated
                            ' in the stream and a key already present from an earlier Open.
                            _variables.Add(newLine.Substring(0, newLinePosition), newLine.Substring(newLinePosition + 1))
                        End If
                    Next newLine
                End If
            Else
                Throw New BDataException(errorCode, "dStmGetSize")
            End If

        End If
    End Sub

    Friend Sub Save(ByVal storageHandle As Integer)
        If _variables.Count = 0 Then
            ' An empty collection writes nothing, so a previously stored "Environment" stream
            ' keeps its old content.
            Return
        End If

        Dim errorCode As Integer
        Dim variableContent As Text.StringBuilder = New Text.StringBuilder

        Dim key As String
        Dim value As String
        ' Lines are joined with LF and no trailing LF: {A:1, B:2} becomes "A=1" LF "B=2". Open
        ' reads this back only while keys contain no '=' or LF and values contain no LF.
        For Each key In _variables.Keys
            value = _variables(key)
            If variableContent.Length > 0 Then
                variableContent.Append(ControlChars.Lf)
            End If
            variableContent.Append(key & "=" & value)
        Next key

        'To save the environment
        errorCode = Bdata2.dStmSave(storageHandle, "Environment", variableContent.ToString, variableContent.Length)
        If errorCode <> 0 Then
            Throw New BDataException(errorCode, "dStmSave")
        End If
    End Sub

    Friend Function Contains(ByVal key As EnvironmentVariableKey) As Boolean
        Return _variables.ContainsKey(key.ToString)
    End Function

    Friend Function Contains(ByVal key As EnvironmentVariableKey, ByVal index As Integer) As Boolean
        ' The index is appended directly to the key text, the same form the indexed GetValue and
        ' UpdateValue use.
        Return _variables.ContainsKey(key.ToString & CStr(index))
    End Function

    Friend Function GetValue(ByVal key As EnvironmentVariableKey) As String
        ' The Dictionary indexer throws KeyNotFoundException for a missing key, so call Contains
        ' first when the key may be absent.
        Return _variables(key.ToString)
    End Function

    Friend Function GetValue(ByVal key As EnvironmentVariableKey, ByVal index As Integer) As String
        Return _variables(key.ToString & CStr(index))
    End Function

    Friend Sub UpdateValue(ByVal key As EnvironmentVariableKey, ByVal newValue As String)
        ' Remove and then Add work as insert-or-replace. Remove ignores a missing key, so the
        ' first update of a key also works.
        _variables.Remove(key.ToString)
        _variables.Add(key.ToString, newValue)
    End Sub

    Friend Sub UpdateValue(ByVal key As EnvironmentVariableKey, ByVal index As Integer, ByVal newValue As String)
        _variables.Remove(key.ToString & CStr(index))
        _variables.Add(key.ToString & CStr(index), newValue)
    End Sub

    Friend Sub Clear()
        ' Clears only the in-memory values. The stored stream is untouched, and Save with no
        ' entries writes nothing.
        _variables.Clear()
    End Sub

    ''' <summary>
    ''' Holds the variables in memory between Open and Save.
    ''' </summary>
    Private _variables As New Dictionary(Of String, String)
End Class
