' Keeps a case-insensitive map from function names to FunctionBase objects. The shared constructor
' fills a shared default map once, and a new instance starts from its own shallow copy of that
' map. Keys are always lower-cased when stored and when looked up, so "Sqrt", "SQRT" and "sqrt"
' reach the same entry. ContainsFunction reports whether a name exists and what parameters it has,
' and Evaluate needs the name to be present before it hands the evaluator and argument tokens to
' the stored function. AddOrOverrideFunction and Clear change only the instance's own map, never
' the shared defaults or other instances.
Imports System.Collections
Imports System.Runtime.CompilerServices
Imports log4net

Public Class FunctionTable
    Implements ICloneable
    Implements IEnumerable

    ''' <summary>
    ''' Runs once, before the type is first used. VB runs shared field initializers, including the
    ''' empty map at the declaration of _functionHashtable_st, ahead of this body, so
    ''' AddSharedFunction always has a map to fill. Because AddSharedFunction uses Hashtable.Add,
    ''' two registrations whose names match case-insensitively would throw here and leave the type
    ''' unusable.
    ''' </summary>
    Shared Sub New()
        AddSharedFunction(New FunctionDelegate("exp", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Exp)))
        ' ln is the natural logarithm (Math.Log) and log is base 10 (Math.Log10), so log(100)
        ' gives 2 while ln(100) gives about 4.605.
        AddSharedFunction(New FunctionDelegate("ln", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Log)))
        AddSharedFunction(New FunctionDelegate("log", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Log10)))
        ' sqr and sqrt are two separate keys for the same Math.Sqrt delegate.
        AddSharedFunction(New FunctionDelegate("sqr", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Sqrt)))
        AddSharedFunction(New FunctionDelegate("sqrt", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Sqrt)))
        AddSharedFunction(New FunctionDelegate("abs", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Abs)))
        ' Math.Sign returns an Integer, which is why it needs the integer-returning delegate type
        ' instead of the double-returning one used around it.
        AddSharedFunction(New FunctionDelegate("sign", New FunctionDelegate.OneDoubleParameterIntegerReturnFunction(AddressOf System.Math.Sign)))

        AddSharedFunction(New FunctionDelegate("sin", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Sin)))
        AddSharedFunction(New FunctionDelegate("cos", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Cos)))
        AddSharedFunction(New FunctionDelegate("tan", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Tan)))

        AddSharedFunction(New FunctionDelegate("asin", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Asin)))
        AddSharedFunction(New FunctionDelegate("acos", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Acos)))
        AddSharedFunction(New FunctionDelegate("atan", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Atan)))

        AddSharedFunction(New FunctionDelegate("sinh", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Sinh)))
        AddSharedFunction(New FunctionDelegate("cosh", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Cosh)))
        AddSharedFunction(New FunctionDelegate("tanh", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Tanh)))

        ' int truncates toward zero through Fix, unlike floor: int(-2.5) is -2 while floor(-2.5)
        ' is -3.
        AddSharedFunction(New FunctionDelegate("int", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf Microsoft.VisualBasic.Fix)))
        AddSharedFunction(New FunctionDelegate("floor", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Floor)))
        AddSharedFunction(New FunctionDelegate("ceil", New FunctionDelegate.OneDoubleParameterDoubleReturnFunction(AddressOf System.Math.Ceiling)))

        ' From here on, the entries wrap Functions members through the generic evaluator delegate
        ' and pass a count and a flag to FunctionDelegate. Several members are registered twice
        ' under an alias such as Avg, FmtEng or Sd. Each alias is its own key, so Count counts it
        ' separately.
        AddSharedFunction(New FunctionDelegate("Average", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Average), 1, True))
        AddSharedFunction(New FunctionDelegate("Avg", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Average), 1, True))
        AddSharedFunction(New FunctionDelegate("Concat", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Concat), 2, True))
        AddSharedFunction(New FunctionDelegate("DecToHex", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.DecToHex), 1, True))
        AddSharedFunction(New FunctionDelegate("ExtractItem", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.ExtractItem), 3, True))
        AddSharedFunction(New FunctionDelegate("FormatToEngineeringFormat", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToEngineeringFormat), 3, True))
        AddSharedFunction(New FunctionDelegate("FmtEng", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToEngineeringFormat), 3, True))
        AddSharedFunction(New FunctionDelegate("FormatToMaxDigits", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToMaxDigits), 2, True))
        AddSharedFunction(New FunctionDelegate("Ftoa", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToMaxDigits), 2, True))
        AddSharedFunction(New FunctionDelegate("FormatToSignificantDigits", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToSignificantDigits), 2, True))
        AddSharedFunction(New FunctionDelegate("Fcvt", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.FormatToSignificantDigits), 2, True))
        AddSharedFunction(New FunctionDelegate("HexToDec", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.HexToDec), 1, False))
        ' If, IsError, IsErr, ErrorValue and ErrorDefault are the only registrations that pass a
        ' fifth constructor argument.
        AddSharedFunction(New FunctionDelegate("If", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.IfThen), 3, False, True))
        AddSharedFunction(New FunctionDelegate("Intercept", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Intercept), 4, True))
        AddSharedFunction(New FunctionDelegate("Icpt", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Intercept), 4, True))
        AddSharedFunction(New FunctionDelegate("IsError", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.IsError), 1, False, True))
        AddSharedFunction(New FunctionDelegate("IsErr", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.IsError), 1, False, True))
        AddSharedFunction(New FunctionDelegate("ErrorValue", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.ErrorValue), 2, False, True))
        AddSharedFunction(New FunctionDelegate("ErrorDefault", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.ErrorValue), 2, False, True))
        AddSharedFunction(New FunctionDelegate("Max", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Max), 2, True))
        AddSharedFunction(New FunctionDelegate("Min", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Min), 2, True))
        AddSharedFunction(New FunctionDelegate("Median", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Median), 2, True))
        AddSharedFunction(New FunctionDelegate("Med", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Median), 2, True))
        AddSharedFunction(New FunctionDelegate("Not", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.NotFunction), 1, False))
        AddSharedFunction(New FunctionDelegate("Round", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Round), 2, True))
        AddSharedFunction(New FunctionDelegate("Slope", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Slope), 4, True))
        AddSharedFunction(New FunctionDelegate("Stdev", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.StDev), 2, True))
        AddSharedFunction(New FunctionDelegate("Sd", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.StDev), 2, True))
        AddSharedFunction(New FunctionDelegate("StDevP", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.StDevP), 2, True))
        AddSharedFunction(New FunctionDelegate("Sum", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Sum), 1, True))
        AddSharedFunction(New FunctionDelegate("LCase", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.LCase), 1, False))
        AddSharedFunction(New FunctionDelegate("UCase", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.UCase), 1, False))
        AddSharedFunction(New FunctionDelegate("PCase", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.PCase), 1, False))
        AddSharedFunction(New FunctionDelegate("Trim", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.Trim), 1, True))
        AddSharedFunction(New FunctionDelegate("LTrim", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.LTrim), 1, True))
        AddSharedFunction(New FunctionDelegate("RTrim", New FunctionDelegate.ExpressionEvaluatorFunction(AddressOf Functions.RTrim), 1, True))

    End Sub

    ''' <summary>
    ''' Shared default map from lower-cased name to FunctionBase. Only the shared constructor fills
    ''' it, and each new instance copies it.
    ''' </summary>
    Private Shared _functionHashtable_st As New Hashtable
    ''' <summary>
    ''' This instance's own map; lookups, overrides and Clear act only on it.
    ''' </summary>
    Private _functionHashtable As Hashtable
    ''' <summary>
    ''' Shared logger, used only by Evaluate.
    ''' </summary>
    Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New()
        ' Hashtable.Clone is shallow: the instance gets its own key set but shares the
        ' FunctionBase objects with the defaults, so adding or removing names here never alters
        ' _functionHashtable_st.
        _functionHashtable = CType(_functionHashtable_st.Clone(), Hashtable)
    End Sub

    ''' <summary>
    ''' Uses the given map as it is, without copying it. Only Clone calls this, and Clone copies the
    ''' map first.
    ''' </summary>
    Private Sub New(ByVal functionHashtable As Hashtable)
        _functionHashtable = functionHashtable
    End Sub

    Public Function Clone() As FunctionTable
        ' The copy is shallow again: the two tables can add, replace or clear names independently,
        ' yet they still point to the same function objects.
        Dim newFunctionTable As New FunctionTable(CType(_functionHashtable.Clone(), Hashtable))
        Return newFunctionTable
    End Function

    Public Sub Clear()
        ' Removes every function from this instance, built-ins included. The shared map keeps
        ' them, so later instances still start with them.
        _functionHashtable.Clear()
    End Sub

    Public Sub AddOrOverrideFunction(ByVal functionItem As FunctionBase)
        ' Assigning through Item adds a missing key or replaces an existing one, unlike
        ' Hashtable.Add. Because the name is lower-cased, a user function registered as "SUM" or
        ' "sum" replaces the built-in Sum.
        _functionHashtable.Item(functionItem.Name.ToLower()) = functionItem
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _functionHashtable.Count
        End Get
    End Property

    Private Overloads Shared Sub AddSharedFunction(ByVal functionItem As FunctionBase)
        _functionHashtable_st.Add(functionItem.Name.ToLower(), functionItem)
    End Sub

    Public Overloads Function ContainsFunction(ByVal functionName As String) As Boolean
        ' Only checks presence. The name must not be Nothing, because it is lower-cased before the
        ' lookup.
        Return _functionHashtable.Contains(functionName.ToLower())
    End Function

    Public Overloads Function ContainsFunction(ByVal functionName As String, ByRef numberOfParameters As Integer, ByRef variableNumberOfParameters As Boolean) As Boolean
        ' The ByRef outputs are written only when the name is found; when the result is False they
        ' keep whatever the caller passed in.
        functionName = functionName.ToLower()
        If _functionHashtable.Contains(functionName) Then
            Dim functionItem As FunctionBase = CType(_functionHashtable(functionName.ToLower()), FunctionBase)
            numberOfParameters = functionItem.NumberOfParameters()
            variableNumberOfParameters = functionItem.VariableNumberOfParameters
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works like the three-argument overload but also reports IsErrorHandler. The outputs again
    ''' stay untouched when the name is missing.
    ''' </summary>
    Public Overloads Function ContainsFunction(ByVal functionName As String, ByRef numberOfParameters As Integer, ByRef variableNumberOfParameters As Boolean, ByRef isErrorHandler As Boolean) As Boolean
        functionName = functionName.ToLower()
        If _functionHashtable.Contains(functionName) Then
            Dim functionItem As FunctionBase = CType(_functionHashtable(functionName.ToLower()), FunctionBase)
            numberOfParameters = functionItem.NumberOfParameters()
            variableNumberOfParameters = functionItem.VariableNumberOfParameters
            isErrorHandler = functionItem.IsErrorHandler
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Evaluate(ByVal functionName As String, ByVal caller As ExpressionEvaluator, ByVal parameterArray As TokenArray) As Token
        ' The name must be present. For a missing key the Hashtable returns Nothing, and the
        ' Evaluate call below then fails with a NullReferenceException, so check with
        ' ContainsFunction first.
        Dim functionItem As FunctionBase = CType(_functionHashtable.Item(functionName.ToLower()), FunctionBase)
        ' The IsInfoEnabled checks skip building the log strings, including result.ToString, when
        ' info logging is off.
        If _log.IsInfoEnabled Then _log.Info("Evaluate " & functionName)
        Dim result As Token = functionItem.Evaluate(caller, parameterArray)
        If _log.IsInfoEnabled Then _log.Info("  Result: " & result.ToString)
        Return result
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        ' Enumerates DictionaryEntry items whose Key is the lower-cased name and whose Value is
        ' the FunctionBase, in no particular order.
        Return _functionHashtable.GetEnumerator()
    End Function

    ''' <summary>
    ''' Explicit ICloneable implementation, which lets the public Clone return the typed
    ''' FunctionTable.
    ''' </summary>
    Private Function Clone1() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

End Class
