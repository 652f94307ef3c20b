' Reports XML management errors by storing an XmlManagementExceptionType member name as the base
' exception's type string, optionally with an inner exception or message arguments. The Type
' property turns that string back into the enum.
Namespace XmlManagement

    Public Class XmlManagementException

        Inherits ExceptionManagement.SolratoException

        Public Shadows ReadOnly Property Type() As XmlManagementExceptionType
            Get
                ' Enum.Parse ignores case here and throws ArgumentException if the stored string
                ' is not an XmlManagementExceptionType member name.
                Return CType([Enum].Parse(GetType(XmlManagementExceptionType), MyBase.Type, True), XmlManagementExceptionType)
            End Get
        End Property

#Region " Constructors"

        Public Sub New(ByVal type As XmlManagementExceptionType)
            MyBase.New(type.ToString())
        End Sub

        Public Sub New(ByVal type As XmlManagementExceptionType, ByVal exception As Exception)
            MyBase.New(type.ToString(), exception)
        End Sub

        Public Sub New(ByVal exception As Exception)
            MyBase.New(exception)
        End Sub

        Public Sub New(ByVal type As XmlManagementExceptionType, ByVal ParamArray arguments As String())
            MyBase.New(type.ToString(), arguments)
        End Sub

#End Region

    End Class

End Namespace
