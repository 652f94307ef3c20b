Namespace Windows.Forms


''' <summary>
''' Brings together all the exceptions thrown by classes in the
''' Solrato.Windows.Forms namespace - some under obvious circumstances.
''' Because such exceptions only need a type specified once the
''' type is known this overloaded version of the exception allows
''' just that.
''' The exception also will be readable in log files etc in native
''' language if needed.
''' </summary>
''' <remarks>
''' See the <b>SolratoException</b> class for details of the base 
''' exception class used above.<br/><br/>
''' The text version of the exception message is derived by calling the
''' enumeration to string translator using the Type enumeration specified
''' in this class.
''' </remarks>
Public Class DialogBoxException
	Inherits ExceptionManagement.SolratoException

	''' <summary>
	''' For things that can be corrected by the user the type may scem redundant,
	''' in fact it s their local language translation of the message that is important.
	''' For everything else the type is ineffable!
	''' </summary>
	''' <remarks></remarks>
	''' <exclude/>
	Public ReadOnly Property Type() As DialogBoxExceptionType
		Get
			' The typed constructors hand the base the enum member's name. Parsing it back,
			' ignoring case, restores the value. A text that is no member name makes Enum.Parse
			' throw ArgumentException.
			Return CType([Enum].Parse(GetType(DialogBoxExceptionType), MyBase.Type, True), DialogBoxExceptionType)
		End Get
	End Property

	''' <summary>
	''' This overload does nothing but call the base exception class.
	''' </summary>
	''' <param name="type">A custom type for the exception.</param>
	''' <remarks></remarks>
    Public Sub New(ByVal type As DialogBoxExceptionType)
		' Only the member name reaches the base. Renaming a DialogBoxExceptionType member
		' therefore changes the stored text and anything that reads it.
		MyBase.New(type.ToString())
	End Sub

	''' <summary>
	''' This constructor does nothing but call the base exception class.
	''' </summary>
	''' <param name="type">The type for the exception.</param>
	''' <param name="exception">Any inner exception.</param>
	''' <remarks></remarks>
    Public Sub New(ByVal type As DialogBoxExceptionType, ByVal exception As Exception)

		MyBase.New(type.ToString(), exception)

    End Sub

	''' <summary>
	''' This constructor does nothing but call the base exception class.
	''' </summary>
	''' <param name="exception">Any exception object.</param>
	''' <remarks></remarks>
    Public Sub New(ByVal exception As Exception)

		MyBase.New(exception)

    End Sub

	''' <summary>
	''' This constructor does nothing but calls the base exception class.
	''' </summary>
	''' <param name="type">The type for the exception.</param>
	''' <param name="arguments">Any arguments.</param>
	''' <remarks></remarks>
    Public Sub New(ByVal type As DialogBoxExceptionType, ByVal arguments() As String)

		MyBase.New(type.ToString(), arguments)

    End Sub

	''' <summary>
	''' This constructor does nothing but call the base exception class.
	''' </summary>
	''' <param name="type">The type for the exception.</param>
	''' <param name="arguments">Any arguments.</param>
	''' <param name="exception">Any exception object.</param>
	''' <remarks></remarks>
    Public Sub New(ByVal type As DialogBoxExceptionType, ByVal arguments() As String, ByVal exception As Exception)

		MyBase.New(type.ToString(), arguments, exception)

    End Sub

End Class

End Namespace
