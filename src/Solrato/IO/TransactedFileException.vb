' Carries a transacted-file failure kind by passing the enum member's name to the base exception
' and parsing it back on read; IsDestinationFileOffline is True only for DestinationNotAvailable
' and DestinationFileLockTimeout.
Namespace IO
	Public Class TransactedFileException

		Inherits ExceptionManagement.SolratoException

		'Properties
		Public Overloads ReadOnly Property Type() As TransactedFileExceptionTypes
			Get
				' The parse ignores case, and a stored name that matches no member makes it throw.
				Return CType([Enum].Parse(GetType(TransactedFileExceptionTypes), MyBase.Type, True), TransactedFileExceptionTypes)
			End Get
		End Property

		Public ReadOnly Property IsDestinationFileOffline() As Boolean
			Get
				If (Me.Type <> TransactedFileExceptionTypes.DestinationNotAvailable AndAlso Me.Type <> TransactedFileExceptionTypes.DestinationFileLockTimeout) Then
					Return False
				End If

				Return True
			End Get
		End Property


		'Constructors
		Public Sub New(ByVal type As TransactedFileExceptionTypes)
			MyBase.New(type.ToString())
		End Sub

		Public Sub New(ByVal type As TransactedFileExceptionTypes, ByVal exception As Exception)
			MyBase.New(type.ToString(), exception)
		End Sub
	End Class
End Namespace
