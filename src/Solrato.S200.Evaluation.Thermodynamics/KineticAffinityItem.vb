' Stores one kinetic affinity result for an evaluation item: its name, temperature, model name and
' number, description, and the values Ka, KdLowerCase and KD. All of these are fixed at
' construction. Only Included, ToolTipText and EvaluationItemIndex can change afterwards, and
' Included starts as True. Clone rebuilds an item field by field through the private parameterless
' constructor. CompareTo orders items by model number, so lists of them can be sorted.
Option Strict On
Option Explicit On 


Friend Class KineticAffinityItem
    Implements IComparable
    Implements ICloneable

    ''' <summary>
    ''' Included is not a parameter, so every item built here starts included and has no tooltip
    ''' text until the setters are called.
    ''' </summary>
    Public Sub New(ByVal evaluationItemName As String, _
                ByVal temperature As Double, _
                ByVal modelName As String, _
                ByVal modelNumber As Integer, _
                ByVal description As String, _
                ByVal ka As Double, _
                ByVal kdLowerCase As Double, _
                ByVal KD As Double, _
                ByVal evaluationItemIndex As Integer)

        MyBase.New()
        _evaluationItemName = evaluationItemName
        _temperature = temperature
        _modelName = modelName
        _modelNumber = modelNumber
        _description = description
        _ka = ka
        _kdLowerCase = kdLowerCase
        _KD = KD
        _evaluationItemIndex = evaluationItemIndex

    End Sub

    ''' <summary>
    ''' This constructor is private, so only Clone can create an empty item and then fill its fields
    ''' directly.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Friend ReadOnly Property EvaluationItemName() As String
        Get
            Return _evaluationItemName
        End Get
    End Property

    Friend ReadOnly Property Temperature() As Double
        Get
            Return _temperature
        End Get
    End Property

    Friend ReadOnly Property ModelName() As String
        Get
            Return _modelName
        End Get
    End Property

    Friend ReadOnly Property ModelNumber() As Integer
        Get
            Return _modelNumber
        End Get

    End Property

    Friend ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    Friend ReadOnly Property Ka() As Double
        Get
            Return _ka
        End Get
    End Property

    Friend ReadOnly Property KdLowerCase() As Double
        Get
            Return _kdLowerCase
        End Get
    End Property

    Friend ReadOnly Property KD() As Double
        Get
            Return _KD
        End Get
    End Property

    ''' <summary>
    ''' The field initializer sets this to True, and Clone carries over whatever the current value
    ''' is.
    ''' </summary>
    Friend Property Included() As Boolean
        Get
            Return _included
        End Get
        Set(ByVal Value As Boolean)
            _included = Value
        End Set
    End Property

    Friend Property ToolTipText() As String
        Get
            Return _toolTipText
        End Get
        Set(ByVal value As String)
            _toolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other constructor values, this index can be reassigned after construction.
    ''' </summary>
    Friend Property EvaluationItemIndex() As Integer
        Get
            Return _evaluationItemIndex
        End Get
        Set(ByVal value As Integer)
            _evaluationItemIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Every field is copied, including the changeable Included, ToolTipText and
    ''' EvaluationItemIndex. The clone therefore starts identical to the source, but later setter
    ''' calls on one do not affect the other. The String fields share references, but strings cannot
    ''' be changed in place.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
        Dim theClonedInstance As New KineticAffinityItem

        theClonedInstance._evaluationItemName = _evaluationItemName
        theClonedInstance._temperature = _temperature
        theClonedInstance._modelName = _modelName
        theClonedInstance._modelNumber = _modelNumber
        theClonedInstance._description = _description
        theClonedInstance._ka = _ka
        theClonedInstance._kdLowerCase = _kdLowerCase
        theClonedInstance._KD = _KD
        theClonedInstance._included = _included
        theClonedInstance._toolTipText = _toolTipText
        theClonedInstance._evaluationItemIndex = _evaluationItemIndex
        theClonedInstance._included = _included

        Return theClonedInstance
    End Function

    Friend Function CompareTo(ByVal obj As Object) As Integer _
            Implements IComparable.CompareTo

        Dim other As KineticAffinityItem
        ' Any argument that is not a KineticAffinityItem, including Nothing, returns 0, so it
        ' compares as equal.
        If TypeOf obj Is KineticAffinityItem Then
            other = DirectCast(obj, KineticAffinityItem)
        Else
            Return 0
        End If
        ' Only the model number decides the order. For example, items with model numbers 2 and 5
        ' give a negative result. Two items with the same number give 0, whatever their names or
        ' values.
        Return _modelNumber.CompareTo(other.ModelNumber)
    End Function


    Private _evaluationItemName As String
    Private _temperature As Double
    Private _modelName As String
    Private _modelNumber As Integer
    Private _description As String
    Private _ka As Double
    Private _kdLowerCase As Double
    Private _KD As Double
    Private _included As Boolean = True
    Private _evaluationItemIndex As Integer
    Private _toolTipText As String

End Class
