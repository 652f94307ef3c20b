' Turns an integer error code from the BData layer into a SolratoException. The base type string
' is the BDataErrorCode enum name, and the message reads "BDE=<code>", optionally prefixed by the
' method name, for example "dCrvGetPt returned BDE=-3". The Type property parses that stored
' string back into the enum.
#Region "Imports"

Imports System
Imports Solrato.ExceptionManagement

#End Region ' Imports

#Region "Type BDataException"
Public Class BDataException
   Inherits SolratoException

   Public Sub New(ByVal bdataError As Integer)
      MyBase.New(BDataExceptionType.BDataErrorCode.ToString(), ("BDE=" & bdataError))

      _bdataError = bdataError
   End Sub

   Public Sub New(ByVal bdataError As Integer, ByVal nameOfBDataMethod As String)
      MyBase.New(BDataExceptionType.BDataErrorCode.ToString(), nameOfBDataMethod & " returned BDE=" & bdataError)

      _bdataError = bdataError
   End Sub


   ''' <summary>
   ''' No error code is supplied here, so BDataError stays 0.
   ''' </summary>
   Public Sub New(ByVal type As BDataExceptionType)
      MyBase.New(type.ToString())
   End Sub

   Public ReadOnly Property Type() As BDataExceptionType
      Get
         Dim exceptionType As BDataExceptionType = Nothing
         ' exceptionType is a value type, so GetType on its default value still yields the enum
         ' type. The parse ignores case and throws if the stored string names no member.
         exceptionType = DirectCast([Enum].Parse(exceptionType.GetType(), MyBase.Type, True), BDataExceptionType)
         Return exceptionType
      End Get
   End Property

   Public ReadOnly Property BDataError() As Integer
      Get
         Return _bdataError
      End Get
   End Property

   Private _bdataError As Integer = Nothing

End Class

#End Region 'Type BDataException
