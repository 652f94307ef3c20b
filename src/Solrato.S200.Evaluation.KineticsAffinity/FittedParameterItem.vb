''' <summary>
''' A fitted parameter with value and standard deviation
''' </summary>
Public Class FittedParameterItem


  ''' <summary>
  ''' Creates one fitted parameter. values must be set with the properties Value and StandardError
  ''' </summary>
  ''' <param name="prmName">name of fitted parameter</param>
  Friend Sub New(ByVal prmName As String)
    ' Value and StandardError stay 0 until set, so TValue is then 0 / 0.
    _name = prmName
  End Sub

  ''' <summary>
  ''' Creates one fitted parameter with value and standard error
  ''' </summary>
  ''' <param name="prmName">Name of the parameter</param>
  ''' <param name="prmValue">Value of the parameter</param>
  ''' <param name="prmStdErr">Standard error of the parameter</param>
  Friend Sub New(ByVal prmName As String, ByVal prmValue As Double, ByVal prmStdErr As Double)
    _name = prmName
    _value = prmValue
    _stdErr = prmStdErr
  End Sub

  Private _name As String
  Friend ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

  Private _value As Double
  Public Property Value() As Double
        Get
            Return _value
        End Get
        Set(setValue As Double)
            _value = setValue
        End Set
    End Property

  Private _stdErr As Double
  Friend Property StandardError() As Double
        Get
            Return _stdErr
        End Get
        Set(ByVal value As Double)
            _stdErr = value
        End Set
    End Property

    ''' <remarks>If StandardError = 0 then NaN(divide by zero) is returned</remarks>
  Friend ReadOnly Property TValue() As Double
        Get
            ' Example: a value of 2.0 with a standard error of 0.5 gives 4.0.
            Return _value / _stdErr
        End Get
    End Property

  Friend ReadOnly Property NameEqualsValue() As String
        Get
            ' Invariant culture keeps a period as the decimal separator, for example "k=0.5",
            ' whatever the user's locale.
            Return _name & "=" & _value.ToString(System.Globalization.NumberFormatInfo.InvariantInfo)
        End Get
    End Property

  Friend ReadOnly Property FormattedValue(ByVal format As EnumsAndHelp.PrmFormat) As String
        Get
            Return FormatParameterValue.FormatValue(_value, format)
        End Get
    End Property

  Friend ReadOnly Property FormattedStandardError() As String
        Get
            Return FormatParameterValue.FormatValue(_stdErr, EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

    ''' <summary>
    ''' Formatted t value (Value / StandardError)
    ''' </summary>
  Friend ReadOnly Property FormattedTValue() As String
        Get
            ' Uses the standard-error format for the t value as well.
            Return FormatParameterValue.FormatValue(Me.TValue(), EnumsAndHelp.PrmFormat.StdErr)
        End Get
    End Property

  Friend Function Clone() As FittedParameterItem
    ' All three fields are Doubles or a String, so the copy shares nothing mutable with this item.
    Return New FittedParameterItem(_name, _value, _stdErr)
  End Function

End Class
