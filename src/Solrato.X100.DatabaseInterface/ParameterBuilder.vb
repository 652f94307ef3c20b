' Builds a list of SqlParameter objects through chained AddParameter calls and returns it from
' Build, matching the ArrayList parameter lists that the database methods add to their commands.
Imports System.Data.SqlClient

Public Class ParameterBuilder

    Dim _parameters As New ArrayList

    Public Function AddParameter(ByVal parameterName As String, _
                        ByVal sqlDbType As SqlDbType, _
                        ByVal value As Object) As ParameterBuilder

        Dim param As New SqlParameter

        param.ParameterName = parameterName
        param.SqlDbType = sqlDbType
        param.Value = value

        _parameters.Add(param)

        Return Me

    End Function

    Public Function AddParameter(ByVal isNullable As Boolean, ByVal parameterName As String, _
                                ByVal sqlDbType As SqlDbType, _
                                ByVal value As Object) As ParameterBuilder

        Dim param As New SqlParameter

        param.IsNullable = isNullable
        param.ParameterName = parameterName
        param.SqlDbType = sqlDbType
        param.Value = value

        _parameters.Add(param)

        Return Me

    End Function


    ''' <summary>
    ''' Returns the builder's own list rather than a copy, so parameters added after Build also
    ''' appear in the list already returned.
    ''' </summary>
    Public Function Build() As ArrayList

        Return _parameters

    End Function

End Class
