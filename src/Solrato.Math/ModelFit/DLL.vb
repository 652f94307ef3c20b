' Represents a model backed by a named function in a native library. It throws NotImplemented for
' curve calculation and for the chart expression, and its parameter description is the function
' name.
Imports System.Runtime.CompilerServices

Namespace ModelFit
  Public Class DLL
    Inherits ModelBase

    Public Sub New(ByVal dllName As String, ByVal functionName As String)
      ' The library name fills the slot that the expression model uses for its expression text,
      ' with an empty variable.
      MyBase.New(ModelType.DLL, dllName, "")

      _functionName = functionName
    End Sub

    Public Overrides Function Calculate(ByVal curveIndex As Integer, ByVal xArray() As Double) As Double()
      Throw New SolratoMathException(SolratoMathExceptionType.NotImplemented, "Calculate not implemented for DLL model type.")
    End Function

    Public Overrides Function BChart5Expression(ByVal curveIndex As Integer) As String
      Throw New SolratoMathException(SolratoMathExceptionType.NotImplemented, "BChart5Expression not implemented for DLL model type.")
    End Function

    Protected Overrides Function CreateParameterDescription() As String
      Return _functionName
    End Function


    Private _functionName As String
  End Class
End Namespace
