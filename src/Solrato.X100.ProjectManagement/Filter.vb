Imports Solrato.X100.SecurityManagement

''' <summary>
''' This object constitute a filter for searches in a bio file database.
''' 
''' The filter can contain multiple conditions but is not empty if and only if
''' at least one condition has been added with an Set... Method. Filter conditions
''' are combined using a logical AND. 
''' </summary>
Public Class Filter

  ''' <summary>
  ''' Each condition counts as set only while its field differs from the default noted beside it.
  ''' The IsFilteredOn... checks compare against these exact defaults. Setting a field back to its
  ''' default clears that condition.
  ''' </summary>
  Private _viewDataOfType As ViewDataTypes 'default not filtered: ViewDataTypes.All
  ''' <summary>
  ''' The string conditions test only for Nothing. An empty string "" therefore counts as a set
  ''' condition and is passed on as a filter value.
  ''' </summary>
  Private _itemName As String  'default not filtered: Nothing
  Private _user As User  'default not filtered: Nothing
  Private _fromDate As Date  'default From Date not filtered: Date.minvalue
  Private _toDate As Date  'default To Date not filtered: 12/31/9999 11:59:59 PM
  Private _project As Project  'default not filtered: Nothing
  'meta data
  Private _chipType As String 'default not filtered: Nothing
  Private _chipName As String 'default not filtered: Nothing
  Private _ligand As String 'default not filtered: Nothing
  Private _analyte As String 'default not filtered: Nothing
  Private _capturingMolecule As String  'default not filtered: Nothing
  Private _wizardId As String 'default not filtered: Nothing
  Private _wizardName As String 'default not filtered: Nothing
  Private _keywords As System.Collections.Specialized.StringCollection

#Region "Constructors"
  ''' <summary>
  ''' An object of the class Filter is created.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    'initialize the internals
    _viewDataOfType = ViewDataTypes.All
    _itemName = Nothing
    _user = Nothing
    ' Nothing for a Date is Date.MinValue, the value IsFilteredOnFromDate treats as not set.
    _fromDate = Nothing
    ' This literal must stay identical to the one in IsFilteredOnToDate. If they differ, every new
    ' filter reports a To date condition and IsFiltered returns True.
    _toDate = #12/31/9999 11:59:59 PM#
    _project = Nothing
    _chipType = Nothing
    _chipName = Nothing
    _ligand = Nothing
    _analyte = Nothing
    _capturingMolecule = Nothing
    _wizardId = Nothing
    _wizardName = Nothing
    _keywords = New System.Collections.Specialized.StringCollection

  End Sub

  ''' <summary>
  ''' Instantiates a selection filter for a specific user 
  ''' </summary>
  ''' <param name="user">The user the filter refers to</param>
  ''' <remarks>
  '''  Calls the default constructor and assigns the optional
  ''' parameters to the corresponding attributes
  ''' </remarks>
  Public Sub New(ByVal user As User)
    Me.New()
    ' This assigns the field directly, which has the same effect as SetUser. Passing Nothing
    ' leaves the filter unfiltered on user.
    _user = user 'use eqvivalent method
  End Sub

  ''' <summary>
  ''' Instantiates a selection filter for a specific folder
  ''' </summary>
  ''' <param name="project">The folder the filter refers to</param>
  ''' <remarks>
  '''  Calls the default constructor and assigns the optional
  ''' parameters to the corresponding attributes
  ''' </remarks>
  Public Sub New(ByVal project As Project)
    Me.New()
    _project = project  'use eqvivalent method
  End Sub

  ''' <summary>
  ''' Instantiates a selection filter with parameters. This constructor
  ''' can be used when both _user and _project need to be initialized with
  ''' valid values.
  ''' </summary>
  ''' <param name="user">The user the filter refers to</param>
  ''' <param name="project">The folder the filter refers to</param>
  ''' <remarks>
  ''' Calls the default constructor and assigns the optional
  ''' parameters to the corresponding attributes
  ''' </remarks>
  Public Sub New(ByVal user As User, ByVal project As Project)
    Me.New()
    _user = user  'use eqvivalent method
    _project = project  'use eqvivalent method
  End Sub

#End Region

#Region "Functions"
  ''' <summary>
  ''' Checks if the DataType attribute is set.
  ''' </summary>
  ''' <returns>True if DataType attribute is set.</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public Function IsFilteredOnDataType() As Boolean
    'Not supposed to be used with CaptureSettingsResult
    Return Not _viewDataOfType = ViewDataTypes.All
  End Function

  ''' <summary>
  ''' Gets the value of the data type attribute or the text
  ''' representation of the data type that is stored in
  ''' the selection filter parameter (object).
  ''' </summary>
  ''' <value>One of the following ItemDataType : All, Results, RawData or CaptureSettings
  ''' If _viewDataOfType is not set
  ''' DataTypeNotFilterd = "All"
  ''' is returned</value>
  ''' <returns>The data type is returned</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public ReadOnly Property DataType() As ViewDataTypes
    Get
      'Not supposed to be used with CaptureSettingsResult
      Return _viewDataOfType
    End Get
  End Property

  ''' <summary>
  ''' Checks if item name (result/data file name) is set.
  ''' </summary>
  ''' <returns>True if name set.</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public Function IsFilteredOnItemName() As Boolean
    'Not supposed to be used with CaptureSettingsResult
    Return (Not _itemName Is Nothing)
  End Function

  ''' <summary>
  ''' Gets the value of the item name attribute;
  ''' The parameter is optional, therefore the value
  ''' may be not set. In that case the attribute has
  ''' a Null(Nothing) value.
  ''' </summary>
  ''' <value>Any value that can be received even a null(Nothing)</value>
  ''' <returns>A name(String) of the results/raw data.</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public ReadOnly Property ItemName() As String
    Get
      'Not supposed to be used with CaptureSettingsResult
      Return _itemName
    End Get
  End Property

  ''' <summary>
  ''' Checks if the lower date boundary, From Date, is set.
  ''' </summary>
  ''' <returns>True if _fromDate has been set.</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnFromDate() As Boolean
    ' A from date explicitly set to Date.MinValue is indistinguishable from no from date.
    Return Not _fromDate.Equals(Date.MinValue)
  End Function

  ''' <summary>
  ''' Gets the value of the from date attribute.
  ''' </summary>
  ''' <value>Any value representing a date.</value>
  ''' <returns>_fromDate</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public ReadOnly Property FromDate() As Date
    Get
      Return _fromDate
    End Get
  End Property

  ''' <summary>
  ''' Checks if the upper date boundary, To Date, is set. 
  ''' </summary>
  ''' <returns>True if _toDate has been set.</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnToDate() As Boolean
    ' The comparison is exact to the tick. Date.MaxValue is 23:59:59.9999999, so it differs from
    ' this literal and counts as a set upper boundary.
    Return Not _toDate.Equals(#12/31/9999 11:59:59 PM#)
  End Function

  ''' <summary>
  ''' Gets the value of the to date attribute which defines the upper boundary.
  ''' </summary>
  ''' <value>Any value that represent a date</value>
  ''' <returns>_toDate if not set 12/31/9999 11:59:59 PM</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public ReadOnly Property ToDate() As Date
    Get
      Return _toDate
    End Get
  End Property

  ''' <summary>
  ''' Checks if the user name attribute is set.
  ''' </summary>
  ''' <returns>True if _user is not Null(Nothing)</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnUser() As Boolean
    Return Not _user Is Nothing
  End Function

  ''' <summary>
  ''' Gets the value stored to the user attribute.
  ''' </summary>
  ''' <value>Any value even a Null(Nothing) </value>
  ''' <returns>_user or Null(Nothing) as user name not set</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property User() As User
    Get
      Return _user
    End Get
  End Property

  ''' <summary>
  ''' Checks if the folder name attribute is set. 
  ''' </summary>
  ''' <returns>True if _project is not null (Nothing) </returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnFolder() As Boolean
    Return Not _project Is Nothing
  End Function

  ''' <summary>
  ''' Gets the project, a valid reference to a CDSProject 
  ''' The value of this attribute is a string that defines 
  ''' the folder to be searched.
  ''' </summary>
  ''' <value>Any value </value>
  ''' <returns>If _project is set to Nothing the project name is not 
  ''' affecting search conditions. Otherwise it retrun _project name</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Folder() As Project
    Get
      Return _project
    End Get
  End Property

  ''' <summary>
  ''' Checks if the chip name attribute is set.
  ''' </summary>
  ''' <returns>True if _chipName is not null (Nothing)</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnChipName() As Boolean
    Return Not _chipName Is Nothing
  End Function

  ''' <summary>
  ''' Gets the name value of the chip the experiment was performed on.
  ''' </summary>
  ''' <value>Any value</value>
  ''' <returns>_chipName</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ChipName() As String
    Get
      Return _chipName
    End Get
  End Property

  ''' <summary>
  ''' Checks if the chip type is set.
  ''' </summary>
  ''' <returns>
  ''' True if the chip type is set otherwise false
  ''' </returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnChipType() As Boolean
    Return Not _chipType Is Nothing
  End Function

  ''' <summary>
  ''' Gets the type of the chip the experiment was performed on. 
  ''' </summary>
  ''' <value>Any String value </value>
  ''' <returns>
  ''' String value of the chip type attribute.
  ''' </returns>
  ''' <remarks></remarks>
  Public ReadOnly Property ChipType() As String
    Get
      Return _chipType
    End Get
  End Property

  ''' <summary>
  ''' Checks if it is filtered on ligand.
  ''' </summary>
  ''' <returns>True if _ligand is set to a value that is not Null(Nothing) </returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnLigand() As Boolean
    Return Not _ligand Is Nothing
  End Function

  ''' <summary>
  ''' Checks if it is filtered on capturing molecule.
  ''' </summary>
  ''' <returns>True if _capturingMolecule is set to a value that is not Null(Nothing) </returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnCapturingMolecule() As Boolean
    Return Not _capturingMolecule Is Nothing
  End Function

  ''' <summary>
  ''' Gets the ligand name.
  ''' </summary>
  ''' <value>Any value that is set</value>
  ''' <returns>_ligand. 
  ''' Null(Nothing) is returned if _ligand is not set. </returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Ligand() As String
    Get
      Return _ligand
    End Get
  End Property

  ''' <summary>
  ''' Checks if it is filtered on Analyte.
  ''' </summary>
  ''' <returns>True if _analyte is set to a value that is not Null(Nothing) </returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnAnalyte() As Boolean
    Return Not _analyte Is Nothing
  End Function

  ''' <summary>
  ''' Gets the value of the analyte name attribute. 
  ''' </summary>
  ''' <value>Any value</value>
  ''' <returns>_analyte</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Analyte() As String
    Get
      Return _analyte
    End Get
  End Property

  ''' <summary>
  ''' Checks if _wizardId has been set.
  ''' </summary>
  ''' <returns>True if _wizardId has been set.</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnWizardId() As Boolean
    Return Not _wizardId Is Nothing
  End Function

  ''' <summary>
  ''' If ID is given as filter, gets the ID for the method used in the analysis.  
  ''' </summary>
  ''' <value>Id of method used for the analysis.</value>
  ''' <returns>_wizardId</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property WizardId() As String
    Get
      Return _wizardId
    End Get
  End Property

  ''' <summary>
  ''' Checks if a name is given as filter.
  ''' </summary>
  ''' <returns>True if the value of _wizardName is set to a value that
  ''' is not Null(Nothing).</returns>
  ''' <remarks></remarks>
  Public Function IsFilteredOnWizardName() As Boolean
    Return Not _wizardName Is Nothing
  End Function

  ''' <summary>
  ''' Gets the value of the wizard name attribute.
  ''' </summary>
  ''' <value>Set with the method SetWizardName(ByVal wizardName As String) </value>
  ''' <returns>The name of the selection method is returned.</returns>
  ''' <remarks></remarks>
  Public ReadOnly Property WizardName() As String
    Get
      Return _wizardName
    End Get
  End Property

  ''' <summary>
  ''' Checks if search key(s) have been set.
  ''' </summary>
  ''' <value>True if search key(s) are set.</value>
  ''' <remarks>SearchKeys property is not supposed to be used with CaptureSettingsResult.</remarks>
  Public Function IsFilteredOnSearchKeys() As Boolean
    ' The collection is created in the constructor and never replaced, so it is never Nothing
    ' here.
    Return _keywords.Count > 0
  End Function

  ''' <summary>
  ''' Gets a reference to the search key(s) that (each) item must match. 
  ''' </summary>
  ''' <value>Any string value or null(Nothing)</value>
  ''' <returns>A reference to a Collection of Strings containing the keyword(s)</returns>
  ''' <remarks>Not supposed to be used with CaptureSettingsResult.</remarks>
  Public ReadOnly Property SearchKeys() As System.Collections.Specialized.StringCollection
    Get
      'Not supposed to be used with CaptureSettingsResult
      Return _keywords
    End Get
  End Property

  ''' <summary>
  ''' Get information if selection filter is filtered. 
  ''' </summary>
  ''' <returns>True if expression filtered.</returns>
  ''' <remarks></remarks>
  Public Function IsFiltered() As Boolean
    ' Every condition must be listed here. A condition missing from this list would be ignored
    ' when deciding whether the filter is filtered at all.
    Return (Me.IsFilteredOnAnalyte OrElse _
            Me.IsFilteredOnCapturingMolecule OrElse _
            Me.IsFilteredOnChipName OrElse _
            Me.IsFilteredOnChipType OrElse _
            Me.IsFilteredOnDataType OrElse _
            Me.IsFilteredOnFromDate OrElse _
            Me.IsFilteredOnItemName OrElse _
            Me.IsFilteredOnLigand OrElse _
            Me.IsFilteredOnFolder OrElse _
            Me.IsFilteredOnSearchKeys OrElse _
            Me.IsFilteredOnToDate OrElse _
            Me.IsFilteredOnUser OrElse _
            Me.IsFilteredOnWizardId OrElse _
            Me.IsFilteredOnWizardName)
  End Function

#Region "Set functions"
  ''' <summary>
  ''' Sets the data type attribute.
  ''' </summary>
  ''' <param name="dataType">Represents a ItemDataType to be used in the selection.)</param>
  ''' <remarks></remarks>
  Public Sub SetDataType(ByVal dataType As ViewDataTypes)
    ' Setting ViewDataTypes.All clears the data type condition.
    _viewDataOfType = dataType
  End Sub

  ''' <summary>
  ''' Sets the item name attribute.
  ''' </summary>
  ''' <param name="name">
  ''' Represent the name of the data or result to be used in the selection
  ''' </param>
  ''' <remarks></remarks>
  Public Sub SetItemName(ByVal name As String)
    _itemName = name
  End Sub

  ''' <summary>
  ''' Sets the user attribute.
  ''' </summary>
  ''' <param name="user">Represent the user to be used in the selection</param>
  ''' <remarks></remarks>
  Public Sub SetUser(ByVal user As User)
    _user = user
  End Sub

  ''' <summary>
  ''' Sets the end/upper date boundary attribute _ToDate.
  ''' </summary>
  ''' <param name="toDate">Represent the creation date to be used 
  ''' for the end of the seek period The seek date to find files on or before, there is no lower limit. </param>
  ''' <remarks>Represent the creation date</remarks>
  Public Sub SetToDate(ByVal toDate As Date)
    ' Passing #12/31/9999 11:59:59 PM# clears the upper boundary.
    _toDate = toDate
  End Sub

  ''' <summary>
  ''' Sets the begin/lower date boundary attribute _fromDate.
  ''' </summary>
  ''' <param name="fromDate">Represent the creation date to be used 
  ''' for the beginning of the seek period The seek date to find files on or after. Souch as; All results since last week or from Jan 10 2008.</param>
  '''    <remarks></remarks>
  Public Sub SetFromDate(ByVal fromDate As Date)
    ' Passing Date.MinValue or Nothing clears the lower boundary.
    _fromDate = fromDate
  End Sub

  ''' <summary>
  ''' Sets the folder name attribute.
  ''' </summary>
  ''' <param name="project">Represent the name of the folder to be used in the selection</param>
  ''' <remarks></remarks>
  Public Sub SetProject(ByVal project As Project)
    _project = project
  End Sub

  ''' <summary>
  ''' Sets the chip name attribute.
  ''' </summary>
  ''' <param name="chipName">
  ''' Represent the name of the chip to be used in the selection
  ''' </param>
  ''' <remarks></remarks>
  Public Sub SetChipName(ByVal chipName As String)
    _chipName = chipName
  End Sub

  ''' <summary>
  ''' Sets the chip type attribute.
  ''' </summary>
  ''' <param name="chipType">
  ''' Represent the type of a chip to be used in the selection.
  ''' </param>
  ''' <remarks></remarks>
  Public Sub SetChipType(ByVal chipType As String)
    _chipType = chipType
  End Sub

  ''' <summary>
  ''' Sets the ligand attribute.
  ''' </summary>
  ''' <param name="ligand">Represent the name of the ligand to be used in the selection</param>
  ''' <remarks></remarks>
  Public Sub SetLigand(ByVal ligand As String)
    _ligand = ligand
  End Sub

  ''' <summary>
  ''' Sets the analyte attribute.
  ''' </summary>
  ''' <param name="analyte">Represent the name of an analyte to be used in the selection</param>
  ''' <remarks></remarks>
  Public Sub SetAnalyte(ByVal analyte As String)
    _analyte = analyte
  End Sub

  ''' <summary>
  ''' Sets the capturing molecule attribute
  ''' </summary>
  ''' <param name="capturingMolecule"></param>
  ''' <remarks></remarks>
  Public Sub SetCapturingMolecule(ByVal capturingMolecule As String)
    _capturingMolecule = capturingMolecule
  End Sub

  ''' <summary>
  ''' Sets the id for method used in the analysis.
  ''' This is an alternative to set a wizard Name and a method.
  ''' </summary>
  ''' <param name="wizardId">Id for the method</param>
  ''' <remarks>The name of the method used is found by looking in 
  ''' a separate data file, The Method Version Database(MVDB), and 
  ''' therefore establishes an alternative for how the name of 
  ''' the method can be given as search parameter. </remarks>
  Public Sub SetWizardId(ByVal wizardId As String)
    _wizardId = wizardId
  End Sub

  ''' <summary>
  ''' Sets the Wizard(method) name attribute. This is a name that 
  ''' considered common terminology and generally known to the 
  ''' user for instance Kinetic or Affinity. Generally the user is 
  ''' more likely to be familiar with the terms used for the 
  ''' methods (the different types of Evaluation units in the user 
  ''' interface). Therefore most users benefit from having the 
  ''' option to give the method name for this rather than a GUID 
  ''' used internal for software identification. 
  ''' </summary>
  ''' <param name="wizardName">String representation of 
  ''' the actual wizard name.</param>
  ''' <remarks>For some Evaluation units, such as Temperature 
  ''' affinity and Kinetic rate, this is valid both for searching 
  ''' among new and old results, although on a low level the 
  ''' methods already have different ID.
  ''' </remarks>
  Public Sub SetWizardName(ByVal wizardName As String)
    _wizardName = wizardName
  End Sub

  ''' <summary>
  ''' Adds a keyword to the search filter.
  ''' </summary>
  ''' <param name="keyword">Represent the search key to be 
  ''' stored in the keyword list and used in the search.</param>
  ''' <remarks></remarks>
  Public Sub SetKeyword(ByVal keyword As String)
    ' No check is made, so duplicates are stored as given. Keywords cannot be removed here; the
    ' collection returned by SearchKeys is this same instance, and changes made through it affect
    ' the filter.
    _keywords.Add(keyword)
  End Sub

#End Region

  ''' <summary>
  ''' Gets a list of the selected conditions.
  ''' </summary>
  ''' <returns>A list of pair, of strings containing the condition: key, value</returns>
  Public Function GetMetaDataList() As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, String))

    'If files should be filtered by any other metadata key then here,
    'first, the key identity and second, the filter implementation of that key
    'must be added explicitely.
    Dim metadata As New System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, String))

    ' Only metadata conditions are listed here. User, folder, item name, dates, data type and
    ' search keys are not, so callers must read those through their own properties. The entries
    ' always come in this fixed order: Analyte, ChipName, ChipType, Ligand, Capture, Wizard,
    ' WizardName.
    If Me.IsFilteredOnAnalyte() Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
                    Of String, String)(FilterKeys.Analyte.ToString, _analyte))
    End If

    If Me.IsFilteredOnChipName() Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
                    Of String, String)(FilterKeys.ChipName.ToString, _chipName))
    End If

    If Me.IsFilteredOnChipType Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
        Of String, String)(FilterKeys.ChipType.ToString, _chipType))
    End If

    If Me.IsFilteredOnLigand() Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
                    Of String, String)(FilterKeys.Ligand.ToString, _ligand))
    End If

    If Me.IsFilteredOnCapturingMolecule Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
        Of String, String)(FilterKeys.Capture.ToString, _capturingMolecule))
    End If

    If Me.IsFilteredOnWizardId Then
      metadata.Add(New System.Collections.Generic.KeyValuePair( _
        Of String, String)(FilterKeys.Wizard.ToString, _wizardId))
    End If

    If Me.IsFilteredOnWizardName Then
      ' This comparison is exact and case-sensitive. Only "Concentration (calibrated)" is sent as
      ' "Concentration Analysis"; every other wizard name is passed unchanged.
      If _wizardName.Equals("Concentration (calibrated)") Then
        metadata.Add(New System.Collections.Generic.KeyValuePair( _
            Of String, String)(FilterKeys.WizardName.ToString, "Concentration Analysis"))
      Else
        metadata.Add(New System.Collections.Generic.KeyValuePair( _
            Of String, String)(FilterKeys.WizardName.ToString, _wizardName))
      End If
    End If

    Return metadata
  End Function

#End Region

  ''' <summary>
  ''' String representation of the filter.
  ''' </summary>
  ''' <returns>A string of parameters and there assign values </returns>
  ''' <remarks></remarks>
  Public Overrides Function ToString() As String
    Dim filterText As New System.Text.StringBuilder
    ' An unfiltered filter yields just "Filtered on:". Each set condition appends a leading space
    ' and Key='value'.
    filterText.Append("Filtered on:")

    If Me.IsFilteredOnUser Then
      filterText.Append(" User='")
      ' This dereferences the user, so a set user must have a FullName.
      filterText.Append(_user.FullName)
      filterText.Append("'")
    End If

    If Me.IsFilteredOnFolder Then
      filterText.Append(" Folder='")
      filterText.Append(_project.Name)
      filterText.Append("'")
    End If

    If Me.IsFilteredOnItemName Then
      ' The name is shown wrapped in asterisks, so "abc" appears as Name='*abc*'.
      filterText.Append(" Name='*")
      filterText.Append(_itemName)
      filterText.Append("*'")
    End If

    If Me.IsFilteredOnFromDate Then
      filterText.Append(" From date='")
      ' ToShortDateString uses the current culture and drops the time of day. Two different
      ' boundaries on the same day print identically.
      filterText.Append(_fromDate.ToShortDateString)
      filterText.Append("'")
    End If

    If Me.IsFilteredOnToDate Then
      filterText.Append(" To date='")
      filterText.Append(_toDate.ToShortDateString)
      filterText.Append("'")
    End If

    'to add key and value of any meta data
    For Each metadata As System.Collections.Generic.KeyValuePair(Of String, String) In GetMetaDataList()
      filterText.Append(" ")
      filterText.Append(metadata.Key)
      filterText.Append("='")
      ' A value translated to "Concentration Analysis" is shown as the wizard name the filter was
      ' given. The summary therefore displays "Concentration (calibrated)" rather than the search
      ' key.
      If metadata.Key.Equals(FilterKeys.WizardName.ToString) AndAlso metadata.Value.Equals("Concentration Analysis") Then
        filterText.Append(_wizardName)
      Else
        filterText.Append(metadata.Value)
      End If
      filterText.Append("'")
    Next

    If Me.IsFilteredOnSearchKeys Then
      filterText.Append(" Search Keys=")
      Dim keywordCount As Integer = 0
      For Each keyword As String In _keywords
        ' A comma separates keywords after the first, so "a" and "b" give " Search Keys=a,b".
        If keywordCount > 0 Then
          filterText.Append(",")
        End If
        filterText.Append(keyword)
        keywordCount += 1
      Next
    End If

    Return filterText.ToString


  End Function

End Class
