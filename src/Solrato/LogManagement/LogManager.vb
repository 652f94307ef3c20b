Namespace LogManagement
	''' -----------------------------------------------------------------------------
	''' <summary>
	'''   Log manager class.
	''' </summary>
	''' <remarks>
	'''   This class is a wrapper for the log4net logger functionality.
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Public Class LogManager
		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Retrieve a logger by name
		''' </summary>
		''' <param name="name">Name of the logger.</param>
		''' <returns>Logger instance.</returns>
		''' <remarks>
		'''   If the named logger exists, then the existing instance is returned. Otherwise,
		'''   a new instance is created.
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Shared Function GetLogger(ByVal name As String) As log4net.ILog
			' log4net returns the same logger instance for the same name.
			Return log4net.LogManager.GetLogger(name)
		End Function

		''' -----------------------------------------------------------------------------
		''' <summary>
		'''   Retrieve a logger based on the type specified.
		''' </summary>
		''' <param name="type">Type (class) that will hold the logger.</param>
		''' <returns>Logger instance.</returns>
		''' <remarks>
		'''   This method is identical to GetLogger(<i>Type Name</i>)
		''' </remarks>
		''' -----------------------------------------------------------------------------
		Public Shared Function GetLogger(ByVal type As System.Type) As log4net.ILog
			Try
				' A failure is written to the console and not rethrown, so callers receive Nothing
				' and must check for it.
				Return log4net.LogManager.GetLogger(type)
			Catch ex As Exception
				'Display the exception error message for diagnostic purposes
				Console.WriteLine(ex.ToString())
			End Try

			'The logger instance is invalid
			Return Nothing
		End Function
	End Class
End Namespace
