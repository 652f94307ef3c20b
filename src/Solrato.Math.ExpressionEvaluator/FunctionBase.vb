''' <summary>
''' Base class for all functions that can be called from expression evaluator script.
''' </summary>
Public MustInherit Class FunctionBase

    ''' <summary>
    ''' These fields are assigned only in the constructors and have no setters, so a function's
    ''' name and signature are fixed once it is created.
    ''' </summary>
    Private _name As String
    Private _numberOfParameters As Integer = 0
    Private _variableNumberOfParameters As Boolean = False
    ''' <summary>
    ''' Only the four-argument constructor can set this. Functions built any other way keep
    ''' False.
    ''' </summary>
    Private _isErrorHandler As Boolean = False

    ''' <summary>Evaluates the function.</summary>
    ''' <param name="caller">The calling expression evaluator.</param>
    ''' <param name="parameterArray">The array storing all parameter tokens.</param>
    Public MustOverride Function Evaluate(ByVal caller As ExpressionEvaluator, _
                                          ByVal parameterArray As TokenArray) As Token

    ''' <summary>Gets the name of the function.</summary>
    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    ''' <summary>Gets whether the function takes a variable number of parameters.</summary>
    Public ReadOnly Property VariableNumberOfParameters() As Boolean
        Get
            Return _variableNumberOfParameters
        End Get
    End Property

    ''' <summary>Gets the number of parameters of the function.</summary>
    Public ReadOnly Property NumberOfParameters() As Integer
        Get
            Return _numberOfParameters
        End Get
    End Property

    ''' <summary>Gets whether the function handles error tokens passed as parameters.</summary>
    Public ReadOnly Property IsErrorHandler() As Boolean
        Get
            Return _isErrorHandler
        End Get
    End Property

    ''' <summary>Initializes a function with its name and number of parameters.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal numberOfParameters As Integer, _
                   Optional ByVal hasVariableNumberOfParameters As Boolean = False)
        _name = name
        _numberOfParameters = numberOfParameters
        _variableNumberOfParameters = hasVariableNumberOfParameters
    End Sub

    ''' <summary>Initializes a function with its name, number of parameters and error handling flag.</summary>
    Public Sub New(ByVal name As String, _
                   ByVal numberOfParameters As Integer, _
                   ByVal hasVariableNumberOfParameters As Boolean, _
                   ByVal isErrorHandler As Boolean)
        ' Chains to the three-argument constructor first, which leaves the flag False, then
        ' sets the flag.
        Me.New(name, numberOfParameters, hasVariableNumberOfParameters)
        _isErrorHandler = isErrorHandler
    End Sub

End Class
