Imports log4net.Core

Namespace ExceptionManagement
    ''' <summary>
    ''' Provides implementations for the SolratoException class.
    ''' </summary>
    <Serializable()> Public Class SolratoException
        Inherits ApplicationException

#Region " Members "
        ' Holds the type of the exception
        Protected myType As String = "default"
        ' Holds the arguments used to customize the excetion message
        Protected myArguments() As String
        ' Holds the Log4Net logging level
        Protected myLevel As Level
#End Region

#Region " Constructors "
        ''' <summary>
        ''' Create a new exception
        ''' </summary>
        Public Sub New()
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New("default")
            ' The type string also becomes the base Message, so Message and Type both read
            ' "default" here. Level.Error gives the error icon and sound in the dialog.
            myType = "default"
            myLevel = Level.Error
        End Sub
        ''' <summary>
        ''' Create a new Solrato exception
        ''' </summary>
        ''' <param name="type">
        ''' Only used if the base type is an exception and if an entry
        ''' with the same key exists
        ''' </param>
        Public Sub New(ByVal type As String)
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New(type)
            ' Handlers look up the user text by Type, so the key passed here must match an entry
            ' in the message configuration.
            myType = type
            myLevel = Level.Error
        End Sub
        ''' <summary>
        ''' Create a new Solrato exception
        ''' </summary>
        ''' <param name="type">
        ''' Only used if the base type is an exception
        ''' </param>
        ''' <param name="level">
        ''' Maps to MessageBoxIcon used to notify the user.
        ''' </param>
        Public Sub New(ByVal type As String, ByVal level As Level)
            MyBase.New(type)
            myType = type
            myLevel = level
        End Sub
        ''' <summary>
        ''' Constructor used to wrap up a standard exception into a Solrato 
        ''' exception, alowing for custom exception handling via defined type. 
        ''' </summary>
        ''' <param name="type"></param>
        ''' <param name="exception"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal type As String, ByVal exception As Exception)
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New(type, exception)
            myType = type
            myLevel = Level.Error
        End Sub

        ''' <summary>
        ''' Same as the wrapping constructor above, but the caller chooses the Level and so the
        ''' dialog icon.
        ''' </summary>
        Public Sub New(ByVal type As String, ByVal exception As Exception, ByVal level As Level)
            MyBase.New(type, exception)
            myType = type
            myLevel = level
        End Sub
        ''' <summary>
        ''' With no type given, Type is "default", so the message lookup uses the default entry.
        ''' </summary>
        Public Sub New(ByVal exception As Exception)
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New("default", exception)
            myType = "default"
            myLevel = Level.Error
        End Sub

        ''' <summary>
        ''' Wraps an exception under the "default" type with a chosen Level.
        ''' </summary>
        Public Sub New(ByVal exception As Exception, ByVal level As Level)
            MyBase.New("default", exception)
            myType = "default"
            myLevel = level
        End Sub

        ''' <summary>
        ''' Create a new Solrato exception
        ''' </summary>
        ''' <param name="type">
        ''' Only used if the base type is an exception and if an entry
        ''' with the same key exists
        ''' </param>
        ''' <param name="arguments">
        ''' The arguments used to substitude the place holders in the exception text.
        ''' </param>
        Public Sub New(ByVal type As String, ByVal ParamArray arguments() As String)
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New(type)
            myType = type
            ' The array reference is stored as given. Later changes to the caller's array show
            ' through Arguments.
            myArguments = arguments
            myLevel = Level.Error
        End Sub
        ''' <summary>
        ''' Create a new Solrato exception
        ''' </summary>
        ''' <param name="type">
        ''' Only used if the base type is an exception and if an entry
        ''' with the same key exists
        ''' </param>
        ''' <param name="arguments">
        ''' The arguments used to substitude the place holders in the exception text.
        ''' </param>
        ''' <param name="exception">
        ''' The excetion to be wrapped into a Solrato exception during handling.
        ''' </param>
        Public Sub New(ByVal type As String, ByVal arguments() As String, _
            ByVal exception As Exception)
            ' Will use Error level mapped to MessageBoxIcon.Error
            MyBase.New(type, exception)
            myType = type
            myArguments = arguments
            myLevel = Level.Error
        End Sub
        ''' <summary>
        ''' Create a new Solrato exception
        ''' </summary>
        ''' <param name="type">
        ''' Only used if the base type is an exception and if an entry
        ''' with the same key exists
        ''' </param>
        ''' <param name="arguments">
        ''' The arguments used to substitude the place holders in the exception text.
        ''' </param>
        ''' <param name="level">
        ''' Maps to MessageBoxIcon used to notify the user.
        ''' </param>
        Public Sub New(ByVal type As String, ByVal arguments() As String, _
           ByVal level As Level)
            MyBase.New(type)
            myType = type
            myArguments = arguments
            myLevel = level
        End Sub

        ''' <summary>
        ''' Constructor need for serialization 
        ''' when exception propagates from a remoting server to the client.  
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                          ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' These keys must match the names written in GetObjectData. Renaming either side
            ' breaks deserialization on the receiving end.
            Me.myType = info.GetValue("myType", GetType(String))
            Me.myArguments = info.GetValue("myArguments", GetType(String()))
            Me.myLevel = info.GetValue("myLevel", GetType(Level))
        End Sub

        ''' <summary>
        ''' Used for seralization of the exception.  
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Base state is written first, then the three fields under the keys the protected
            ' constructor reads back.
            MyBase.GetObjectData(info, context)
            info.AddValue("myType", Me.myType, GetType(String))
            info.AddValue("myArguments", myArguments, GetType(String()))
            info.AddValue("myLevel", myLevel, GetType(Level))
        End Sub

#End Region

#Region " Public Properties "
        ''' <summary>
        ''' Returns the type of exception
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Return myType
            End Get
        End Property

        ''' <summary>
        ''' Returns the arguments used to customize the excetion message
        ''' </summary>
        Public ReadOnly Property Arguments() As String()
            Get
                ' This is Nothing when the exception was built with a constructor that takes no
                ' arguments.
                Return myArguments
            End Get
        End Property
        ''' <summary>
        ''' Returns the Log4Net logging level.  
        ''' Can be used to show Message Box with icons etc.
        ''' </summary>
        Public ReadOnly Property Level() As Level
            Get
                ' Constructors without a level parameter always set Level.Error. Only the level
                ' overloads can store another value, including Nothing.
                Return myLevel
            End Get
        End Property
#End Region
    End Class
End Namespace
