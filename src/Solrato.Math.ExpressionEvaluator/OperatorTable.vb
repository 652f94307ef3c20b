' Holds one shared, case-insensitive table of operator symbols and words, each with its token
' type, priority and associativity. The shared constructor fills the table once, and afterwards it
' is only read. Lookups lower-case the query, so "AND" and "and" match. Any string that is not in
' the table, such as a function name, gets FunctionPriority.
Imports System.Collections
Imports System.Collections.Specialized

Friend Class OperatorTable

    ''' <summary>
    ''' Priority 7 lies above every operator entry (1 to 6), so anything not found as an operator
    ''' ranks above all of them.
    ''' </summary>
    Private Const FunctionPriority As Integer = 7

    Private Shared _operatorHashtable_st As New Hashtable

    Private Class OperatorEntry
        Public [Operator] As String
        Public Type As TokenTypes
        Public Priority As Integer
        Public RightAssociative As Boolean

        Public Sub New(ByVal operatorString As String, ByVal operatorType As TokenTypes, ByVal operatorPriority As Integer, Optional ByVal isRightAssociative As Boolean = False)
            [Operator] = operatorString
            Type = operatorType
            Priority = operatorPriority
            RightAssociative = isRightAssociative
        End Sub
    End Class

    ''' <summary>
    ''' Priorities rise from logical (1) through comparison (2), additive (3), multiplicative (4)
    ''' and power (5) to the single unary entry (6).
    ''' </summary>
    Shared Sub New()

        AddOperator(New OperatorEntry("and", TokenTypes.BinaryOperator, 1))
        AddOperator(New OperatorEntry("or", TokenTypes.BinaryOperator, 1))
        AddOperator(New OperatorEntry("xor", TokenTypes.BinaryOperator, 1))

        AddOperator(New OperatorEntry("=", TokenTypes.BinaryOperator, 2))
        AddOperator(New OperatorEntry(">", TokenTypes.BinaryOperator, 2))
        AddOperator(New OperatorEntry("<", TokenTypes.BinaryOperator, 2))
        AddOperator(New OperatorEntry("<>", TokenTypes.BinaryOperator, 2))
        AddOperator(New OperatorEntry(">=", TokenTypes.BinaryOperator, 2))
        AddOperator(New OperatorEntry("<=", TokenTypes.BinaryOperator, 2))

        AddOperator(New OperatorEntry("+", TokenTypes.BinaryOperator, 3))
        AddOperator(New OperatorEntry("-", TokenTypes.BinaryOperator, 3))

        AddOperator(New OperatorEntry("*", TokenTypes.BinaryOperator, 4))
        AddOperator(New OperatorEntry("/", TokenTypes.BinaryOperator, 4))
        AddOperator(New OperatorEntry("mod", TokenTypes.BinaryOperator, 4))

        ' ^ is the only entry marked right-associative, meaning 2^3^2 groups as 2^(3^2) = 512
        ' rather than (2^3)^2 = 64.
        AddOperator(New OperatorEntry("^", TokenTypes.BinaryOperator, 5, True))

        AddOperator(New OperatorEntry("±", TokenTypes.UnaryOperator, 6))
    End Sub

    Public Shared Function GetOperatorPriority(ByVal [operator] As String) As Integer
        [operator] = [operator].ToLower
        If Not _operatorHashtable_st.Contains([operator]) Then
            Return FunctionPriority
        Else
            Dim operatorEntryReference As OperatorEntry = CType(_operatorHashtable_st.Item([operator]), OperatorEntry)
            Return operatorEntryReference.Priority
        End If
    End Function

    Public Shared Function IsOperatorRightAssociative(ByVal [operator] As String) As Boolean
        [operator] = [operator].ToLower
        ' Strings not in the table are reported as left-associative.
        If Not _operatorHashtable_st.Contains([operator]) Then
            Return False
        Else
            Dim operatorEntryReference As OperatorEntry = CType(_operatorHashtable_st.Item([operator]), OperatorEntry)
            Return operatorEntryReference.RightAssociative
        End If
    End Function

    ''' <summary>
    ''' Builds a new collection on each call, so callers may change it freely; its order follows the
    ''' Hashtable and is unspecified.
    ''' </summary>
    Public Shared Function GetOperators() As StringCollection
        Dim result As New StringCollection()
        For Each item As DictionaryEntry In _operatorHashtable_st
            result.Add(CStr(item.Key).ToLower())
        Next item
        Return result
    End Function

    Private Shared Sub AddOperator(ByVal [operator] As OperatorEntry)
        ' Hashtable.Add throws on a repeated key, so each symbol can be registered only once.
        _operatorHashtable_st.Add([operator].Operator.ToLower(), [operator])
    End Sub


End Class
