''' <summary>
''' This class holds all of the spot information for a chip.
''' </summary>
Public MustInherit Class SpotInformationItemCollectionBase
    Implements IEnumerable, IDisposable

    Protected _spotInformations As Dictionary(Of String, SpotInformationItemBase)
    ''' <summary>
    ''' The reference to chip information.
    ''' </summary>
    Protected _chipInformation As ChipInformationBase

#Region "Protected Constructors"
    ''' <summary>
    ''' Hidden constructor.
    ''' </summary>
    ''' <param name="usedInChipInformation"></param>
    Protected Sub New(ByVal usedInChipInformation As ChipInformationBase)
        _chipInformation = usedInChipInformation
        ' Spots are keyed by spot name with a case-insensitive invariant comparison, so "fc=2"
        ' finds "Fc=2".
        _spotInformations = New Dictionary(Of String, SpotInformationItemBase)(StringComparer.InvariantCultureIgnoreCase)
    End Sub
#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Adds the spot information 'spotItem' to the collection.
    ''' </summary>
    ''' <param name="spotItem"></param>
    Protected Friend Sub Add(ByVal spotItem As SpotInformationItemBase)
        ' A duplicate name throws ArgumentException. When spot information is not displayed, each
        ' flow cell yields one name, so only one spot per flow cell can be added.
        _spotInformations.Add(spotItem.Name, spotItem)
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Returns the spotInfo for the spot name 'spotName'.
    ''' </summary>
    ''' <param name="spotName"></param>
    ''' <value></value>
    Default Public ReadOnly Property Item(ByVal spotName As String) As SpotInformationItemBase
        Get
            ' An unknown name throws KeyNotFoundException.
            Return _spotInformations(spotName)
        End Get
    End Property

    ''' <summary>
    ''' Returns the spotInfo for the flow cell 'flowCellNumber' and spot
    ''' number 'spotNumber'.
    ''' </summary>
    ''' <param name="flowCellNumber"></param>
    ''' <param name="spotNumber"></param>
    ''' <value></value>
    Default Public ReadOnly Property Item(ByVal flowCellNumber As Integer, ByVal spotNumber As Integer) As SpotInformationItemBase
        Get
            ' The name is rebuilt from the current prefixes and display setting, which must match
            ' those used when the spot was created.
            Return _spotInformations(SpotInformationItemBase.CreateSpotName(flowCellNumber, spotNumber, _chipInformation.DisplaySpotInformation))
        End Get
    End Property

    ''' <summary>
    ''' Removes the spot with spot name 'key' from the spot information collection..
    ''' </summary>
    ''' <param name="key"></param>
    Protected Friend Sub Remove(ByVal key As String)
        _spotInformations.Remove(key)
    End Sub

    ''' <summary>
    ''' Returns the number of spots in the collection.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return _spotInformations.Count
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Allows for enumeration of the collection's elements.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' This enumerates the spot items, not their names, in dictionary order. That order also
        ' sets the output order of GetSaveStream.
        Return _spotInformations.Values.GetEnumerator
    End Function
#End Region

#Region "Protected Internal Methods"

    Protected Friend Function GetSaveStream(Optional ByVal preserveOS9Compatiblity As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder

        For Each spotItem As SpotInformationItemBase In _spotInformations.Values
            sb.Append(spotItem.GetSaveStream(preserveOS9Compatiblity))
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Only spots already in the collection are filled. Keys for other flow cell and spot pairs are
    ''' ignored, and each spot scans the whole stream.
    ''' </summary>
    Protected Sub ParseSaveStream(ByVal stream As String)
        For Each spotItem As SpotInformationItemBase In _spotInformations.Values
            spotItem.ParseSaveStream(stream)
        Next
    End Sub
#End Region

#Region "IDisposable Pattern"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Releases any unmanaged resources and calls the <see cref="IDisposable.Dispose"/> method of any
    ''' objects that are aggregated by the instance.
    ''' </summary>
    ''' <param name="disposing">Indicates explicit disposal of resources.</param>
    ''' <remarks>If the object instance is not disposed explicitly with the <see cref="IDisposable.Dispose"/>
    ''' or <see cref="M:IDisposable.SpotInformationItemCollectionBase.Dispose"/> methods, then this method gets called by the
    ''' garbage collector with <paramref name="disposing"/> receiving a value of <see langword="False" />.
    ''' When the method is called with <paramref name="disposing"/> hvaing a value of <see langword="True" />,
    ''' it is safe to dispose any managed object references as well as free unmanaged resources.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _spotInformations IsNot Nothing Then
                    ' Each spot in the collection is disposed here. Spots taken out earlier with
                    ' Remove are not.
                    For Each spotItem As SpotInformationItemBase In _spotInformations.Values
                        spotItem.Dispose()
                    Next
                    _spotInformations = Nothing
                End If
                _chipInformation = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Releases the resources internally managed by the current instance.
    ''' </summary>
    ''' <remarks>If a third-party is required to dispose this instance of the object, then 
    ''' <see cref="IDisposable.Dispose"/> or <see cref="M:IDisposable.SpotInformationItemCollectionBase.Dispose"/>
    ''' methods must be explicitly called by the thrid-party's code.</remarks>
    ''' <history>
    ''' 	2/15/2006	Created
    ''' </history>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
