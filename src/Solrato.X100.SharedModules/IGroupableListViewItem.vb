''' <summary>
''' Used in conjunction with the BiaListViewGroup object to group and sort BiaListViewItem objects.
''' GroupableListViewItemDataType enum may list data types supported by IGroupableListViewItem. (Currently only String and Date are supported)
''' </summary>
<System.CLSCompliant(True)> Public Enum GroupableListViewItemDataType
    ''' <summary>Indicates that the string type is supported</summary>
    TypeString
    ''' <summary>Indicates that the date type is supported</summary>
    TypeDate
End Enum

''' <summary> Classes that will implement this interface are expected to be able to collect 
''' information about themselves that is enough for the BiaListViewGroup class to sort them 
''' based on a key as well as group the list item based on the value of that same key.
''' </summary>
''' <remarks>
''' <list type="bullet">
''' <listheader>For its use see related classes:</listheader>
''' <item>
'''   <description><see cref="Solrato.X100.Framework.BiaListView">BiaListView</see></description>
''' </item>
''' <item>
'''   <description><see cref="Solrato.X100.Framework.BiaListViewItem">BiaListViewItem</see></description>
''' </item>
''' </remarks>
''' <example>
''' <p>
''' In the following example, the class <c>MyData</c> also wrapps data for a given list item. This information includes the Control Sample Type.
''' This enum is key in collecting differences and similarities so they can be grouped in a BiaListView.
''' <example>
''' Step 1: Create a BiaListView and set its GroupEnabled property to True
''' <code>
''' Dim myListView As new BiaListView
''' myListView.GroupEnabled  = True
''' </code>
''' </example>
''' <example>
''' Step 2: Create as many BiaListViewGroup objects as different keys are needed for grouping the list items.
''' Each BiaListViewGroup should be constructed with a unique BiaControlSampleType key
''' <code>
''' Dim ligandGroup As New BiaListViewGroup(BiaControlSampleType.Ligand, "Ligand")
''' Dim analyteGroup As New BiaListViewGroup(BiaControlSampleType.Analyte, "Analyte")
'''
''' myListView.Groups.Add(ligandGroup)
''' myListView.Groups.Add(analyteGroup)
''' </code>
''' </example>
''' <example>
''' Step 3: Set the PrimaryGroupKey and, optionally, the SecondaryGroupKey on the <c>BiaListViewGroup</c>.
''' <code>
''' 'primary key for ligandGroup does not get set because ligandGroup will only contain Ligand items.
''' analyteGroup.PrimaryGroupKey = BiaControlSampleType.Analyte 'as analyte items are prefixed with number of replicates the sorting key will be the replicates and we group by analyte object 
''' analyteGroup.SecondaryGroupKey = BiaControlSampleType.RunName 'the Analytes within a replicate will be grouped by the Analyte each item belongs to
''' </code>
''' </example>
''' <example>
''' Step 4: Set the SortKey of the <c>BiaListView</c>
''' <code>
''' myListView.SortKey = BiaControlSampleTypeKey.SampleTypeName 'the list should be alphabetically sorted by sample type name
''' </code>
''' </example>
''' <example>
''' Step 5: For each program object to be added to the list, make the object implement this interface
''' <code>
''' Public Class MyData
'''     Implements IGroupableListViewItem
'''	     'specific data for a given item like sample type should go here
'''     'that the items to be added to the list should keep
'''
'''     Public ReadOnly Property IsGroupable(ByVal key As System.Enum) As Boolean Implements IGroupableListViewItem.IsGroupable
'''     Get
'''         Select Case CType(key, BiaControlSampleTypeKey)
'''             Case BiaControlSampleTypeKey.ControlSampleType
'''                 Return True
'''             Case BiaControlSampleTypeKey.RunName
'''                 Return True
'''             Case Else
'''                 'no need to check the product here - a 0 (zero) return value implies a product sort request - there are no negative enum values -
'''                 Dim errorMessage As String = "Key enum value is invalid / IsGroupable not supported for given enum value."
'''                 'sample type name could not be retrieved - abort sort
'''                 Throw New ApplicationException(errorMessage)
'''         End Select
'''     End Get
''' End Property
''' 
'''     Public Function GetTypeOfValue(ByVal key As System.Enum) As GroupableListViewItemDataType
'''         Select Case CType(key, BiaControlSampleTypeKey)
'''             Case BiaControlSampleTypeKey.ControlSampleType
'''         		Return GroupableListViewItemDataType.TypeDate
'''             Case BiaControlSampleTypeKey.RunName
'''         		Return GroupableListViewItemDataType.TypeString
'''         End Select	
''' End Sub
'''
'''     Public Function IGroupableListViewItem_GetStringValue(ByVal key As System.Enum) as String
'''         Select Case CType(key, BiaControlSampleTypeKey)
'''             Case BiaControlSampleTypeKey.RunName
'''                 Return SampleName
'''         End Select
'''     End Function
'''
'''     Public Function IGroupableListViewItem_GetDateValue(ByVal key As System.Enum) As DateTime
'''         Select Case CType(key, BiaControlSampleTypeKey)
''' 	    Case BiaControlSampleTypeKey.SampleTypeName
''' 		    Return ControlSampleType
''' 	End Select
'''     End function
''' End Class 'MyData
''' </code>
''' <example/>
''' </example>
''' </p>
Public Interface IGroupableListViewItem
    '''<param name="key">A property that can be stored in B/Core/Diva data and is within the limits of types supported by GroupableListViewItemDataType.</param>
    Default ReadOnly Property IsGroupable(ByVal key As System.Enum) As Boolean
    ''' <summary>
    ''' Tells the caller which typed getter holds the value for a key: TypeString pairs with
    ''' GetStringValue and TypeDate with GetDateValue. GroupableListViewItemDataType has only
    ''' these two types, so a key whose value has any other type has no matching getter and
    ''' cannot be reported here. The return type is an enum, so an implementation that falls
    ''' through without returning gives 0, which is TypeString.
    ''' </summary>
    Function GetTypeOfValue(ByVal key As System.Enum) As GroupableListViewItemDataType
    ''' <summary>
    ''' The key is typed System.Enum, so a value of any enum type is accepted at compile time
    ''' and arrives boxed. An implementer must decide how to handle keys of enum types it does
    ''' not know, for example by throwing as the example in the remarks does. A String result
    ''' may be Nothing.
    ''' </summary>
    Function GetStringValue(ByVal key As System.Enum) As String
    ''' <summary>
    ''' DateTime is a value type and cannot be null, so an implementation that returns Nothing
    ''' or falls through yields DateTime.MinValue. Callers cannot tell that result apart from a
    ''' real MinValue.
    ''' </summary>
    Function GetDateValue(ByVal key As System.Enum) As DateTime
End Interface
