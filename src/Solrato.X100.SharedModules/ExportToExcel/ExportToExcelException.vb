Imports System.Resources

Namespace ExportToExcel

''' <summary>
'''     Represents error conditions that occur during the export to Excel functionality. 
''' </summary>
''' <remarks>
''' </remarks>
Public Class ExportToExcelException
    Inherits ExceptionManagement.SolratoException

    ''' <summary>
    '''     Creates an exception instance of type 'type'. 
    ''' </summary>
    ''' <param name="type">One of the types from ExportToExcelExceptionType.</param>
    Public Sub New( type As ExportToExcelExceptionType )
        ' The enum member's name is stored as the base type text. The Type property parses it
        ' back.
        MyBase.New( type.ToString() )
    End Sub

    ''' <summary>
    '''     Creates an exception instance of type 'type', including the exception that 
    '''     occured before the new one is thrown based on it. 
    ''' </summary>
    ''' <param name="type">One of the types from ExportToExcelExceptionType.</param>
    ''' <param name="exception">The exception that occured before the new one is thrown.</param>
    Public Sub New( type As ExportToExcelExceptionType, exception As Exception )
        MyBase.New( type.ToString(), exception )
    End Sub

    ''' <summary>
    '''     Creates an exception instance of type 'type', initializing the exception info with 
    '''     the array of arguments.
    ''' </summary>
    ''' <param name="type">One of the types from ExportToExcelExceptionType.</param>
    ''' <param name="arguments">An array of arguments to initialize this exception's ExceptionInfo with.</param>
    Public Sub New( type As ExportToExcelExceptionType, arguments() As String )
        ' The arguments go into the exception info alongside the type name. Callers here pass the
        ' failing native call and its return code.
        MyBase.New( type.ToString(), arguments )
    End Sub

    ''' <summary>
    '''     Creates an exception instance of type 'type', initializing the exception info with 
    '''     the array of arguments, and including the exception that 
    '''     occured before the new one is thrown based on it. 
    ''' </summary>
    ''' <param name="type">One of the types from ExportToExcelExceptionType.</param>
    ''' <param name="arguments">An array of arguments to initialize this exception's ExceptionInfo with.</param>
    ''' <param name="exception">The exception that occured before the new one is thrown.</param>
    Public Sub New( type As ExportToExcelExceptionType, arguments() As String, exception As Exception )
        MyBase.New( type.ToString(), arguments, exception )
    End Sub

    ''' <summary>
    '''     Gets the ExportToExcelExceptionType. 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public ReadOnly Property Type() As ExportToExcelExceptionType
        Get
            ' Parsing ignores case. If the base text is not a member name, Enum.Parse throws
            ' ArgumentException, so this holds only while the text came from one of these
            ' constructors.
            Return _
                CType( _
                    [Enum].Parse( GetType( ExportToExcelExceptionType ), MyBase.Type, True ), _
                    ExportToExcelExceptionType )
        End Get
    End Property
End Class 'ExportToExcelException

End Namespace
