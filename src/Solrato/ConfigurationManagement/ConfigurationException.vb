Imports Solrato.ExceptionManagement

Namespace ConfigurationManagement

#Region " ConfigurationException class "

  ''' -----------------------------------------------------------------------------
  ''' <summary>
  ''' Standard exception class for all application specific configuration errors 
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  ''' -----------------------------------------------------------------------------
  Public Class ConfigurationException
    Inherits SolratoException

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal type As ConfigurationExceptionType)
      ' The category is passed on as its member name, not its number. Renaming an enum member
      ' therefore changes the text the base receives and what Type has to parse back.
      MyBase.New(type.ToString())
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal type As ConfigurationExceptionType, ByVal exception As Exception)
      MyBase.New(type.ToString(), exception)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal message As String, ByVal exception As Exception)
      MyBase.New(message, exception)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal exception As System.Exception)
      ' No category or message is given here, so Type may not resolve for this instance.
      MyBase.New(exception)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new instance of <see cref="ConfigurationException"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub New(ByVal type As ConfigurationExceptionType, ByVal ParamArray arguments As String())
      ' Only the category name is passed as the message. Any formatting of the arguments into it
      ' is left to the base class.
      MyBase.New(type.ToString(), arguments)
    End Sub

#Region " Properties "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Exception Type
    ''' </summary>
    ''' <value>ConfigurationExceptionType</value>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Overloads ReadOnly Property Type() As ConfigurationExceptionType
      Get
        ' Enum.Parse ignores case here, so the name may come back in any casing. If the base Type
        ' is not a ConfigurationExceptionType name or number, Parse throws ArgumentException. That
        ' can happen for instances built from a plain message or an inner exception alone.
        Return [Enum].Parse(GetType(ConfigurationExceptionType), MyBase.Type, True)
      End Get
    End Property

#End Region

  End Class

#End Region

End Namespace
