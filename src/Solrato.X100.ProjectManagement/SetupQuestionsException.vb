''' <summary>
''' Exception for the setup-question flow whose kind is a SetupQuestionsExceptionType. The
''' constructors pass the enum member's name to the base exception. The shadowing Type property
''' parses that stored text back into the enum, so the text must be a member name. Inner exceptions
''' and string arguments go straight to the base.
''' </summary>
Public Class SetupQuestionsException
    Inherits Solrato.ExceptionManagement.SolratoException

#Region " Constructors "

    Public Sub New()
    End Sub

    Public Sub New(ByVal exceptionType As SetupQuestionsExceptionType)
        MyBase.New(exceptionType.ToString())
    End Sub

    Public Sub New(ByVal exceptionType As SetupQuestionsExceptionType, ByVal innerException As Exception)
        MyBase.New(exceptionType.ToString(), innerException)
    End Sub


    Public Sub New(ByVal exceptionType As SetupQuestionsExceptionType, ByVal arguments() As String)
        MyBase.New(exceptionType.ToString(), arguments)
    End Sub


#End Region

#Region " Properties "

    Public Shadows ReadOnly Property Type() As SetupQuestionsExceptionType
        Get
            Return CType([Enum].Parse(GetType(SetupQuestionsExceptionType), MyBase.Type), SetupQuestionsExceptionType)
        End Get
    End Property

#End Region

End Class
