' Reports a failed Bmath2 native call as a SolratoException that carries the method name and its
' numeric error code.
Imports Solrato.ExceptionManagement

Public Class BMath2Exception
    Inherits SolratoException

    Private Const _BMATH_EXCEPTION = "BMath2 exception"

    Public Sub New(ByVal mathMethod As String, ByVal mathErrorCode As Integer)
        ' For example, method "mFitBegin" with code -35 gives the message "mFitBegin returned
        ' BME=-35".
        MyBase.New(_BMATH_EXCEPTION, mathMethod & " returned BME=" & mathErrorCode)
    End Sub
End Class
