Imports Solrato.ExceptionManagement

''' <summary>
''' This exceptions is thrown whenever an business or data 
''' access activity in Project Management cannot be completed 
''' as desired. 
''' </summary>
Public Class ProjectManagementException
  Inherits SolratoException

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' The enum member name becomes the base type text, so renaming a
  ''' ProjectManagementExceptionType member changes what callers see.
  ''' </summary>
  Public Sub New(ByVal type As ProjectManagementExceptionType)
    MyBase.New(type.ToString())
  End Sub

  Public Sub New(ByVal type As ProjectManagementExceptionType, ByVal exception As Exception)
    MyBase.New(type.ToString(), exception)
  End Sub

  Public Sub New(ByVal type As ProjectManagementExceptionType, ByVal arguments As String())
    MyBase.New(type.ToString(), arguments)
  End Sub

  ''' <summary>
  ''' Exception type.
  ''' </summary>
  ''' <value>Exception type</value>
  Public Overloads ReadOnly Property Type() As ProjectManagementExceptionType
    Get
      ' Enum.Parse throws ArgumentException when the base type text is not a member name, so
      ' this only round-trips for instances built from a ProjectManagementExceptionType.
      Return DirectCast([Enum].Parse(GetType(ProjectManagementExceptionType), MyBase.Type), ProjectManagementExceptionType)
    End Get
  End Property

End Class
