#Region "Imports Statements"

Imports Solrato.ExceptionManagement

#End Region


''' <summary>
''' A report configuration exception.
''' </summary>
Public Class ReportManagementException
	Inherits SolratoException

#Region "Properties"

	''' <summary>
	''' Returns the exception type.
	''' </summary>
	Public ReadOnly Property Type() As ReportManagementExceptionType
		Get
			' Recovers the enum from the type name the constructors passed to the base class,
			' ignoring case. A base Type that is not a member name makes Enum.Parse throw.
			Return CType([Enum].Parse(GetType(ReportManagementExceptionType), MyBase.Type, True), ReportManagementExceptionType)
		End Get
	End Property

#End Region 'Properites

#Region "Public Methods"

	''' <summary>
	''' Constructs a report configuration exception
	''' </summary>
	''' <param name="type">The type of report configuration</param>
	Public Sub New(ByVal type As ReportManagementExceptionType)

		' The enum member name is stored as the base type string. The Type property depends on
		' this to parse it back.
		MyBase.New(type.ToString)

	End Sub 'New
	
	''' <summary>
	''' Constructs a report configuration exception
	''' </summary>
	''' <param name="type">The type of report configuration</param>
	''' <param name="exception">A system exception to be added to the solrato exception</param>
	Public Sub New(ByVal type As ReportManagementExceptionType, ByVal exception As Exception)

		MyBase.New(type.ToString, exception)

	End Sub 'New
	
	''' <summary>
	''' Constructs a report configuration exception
	''' </summary>
	''' <param name="type">The type of report configuration</param>
	''' <param name="arguments">List of arguments to the error message to be inserted to the message.</param>
	Public Sub New(ByVal type As ReportManagementExceptionType, ByVal arguments() As String)
 
		MyBase.New(type.ToString, arguments)

	End Sub 'New

#End Region

End Class 'ReportManagementException
 
