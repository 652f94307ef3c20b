''' <summary>
''' Groups the commands seen for one cycle and file number, keyed by command name. AddCommand stores
''' a new CommandItem the first time a name appears and afterwards only counts another injection on
''' the stored item. Calling it three times with one name leaves one entry whose NumberOfInjections
''' is 3.
''' </summary>
Public Class RowItem
    Private _commands As New Dictionary(Of String, CommandItem)
    Private _cycle As Integer
    Private _filenumber As Integer

    Friend Sub New(ByVal cycle As Integer, ByVal filenumber As Integer, ByVal curve As String)
        _cycle = cycle
        _filenumber = filenumber
    End Sub

    Friend Sub AddCommand(ByVal name As String)
        Dim c As New CommandItem(name)
        If _commands.ContainsKey(name) Then
            _commands.Item(name).AddInjection()
        Else
            _commands.Add(name, c)
        End If
    End Sub

    Friend ReadOnly Property File() As Integer
        Get
            Return _filenumber
        End Get
    End Property
    Friend ReadOnly Property Cycle() As Integer
        Get
            Return _cycle
        End Get
    End Property

    Default Friend Overloads ReadOnly Property Item(ByVal commandName As String) As CommandItem
        Get
            ' Throws KeyNotFoundException for an unknown name, so check ContainsCommand first.
            Return _commands.Item(commandName)
        End Get
    End Property

    Friend ReadOnly Property ContainsCommand(ByVal commandName As String) As Boolean
        Get
            Return _commands.ContainsKey(commandName)
        End Get
    End Property

End Class
