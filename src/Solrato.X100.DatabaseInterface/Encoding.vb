Imports System.Security.Cryptography

Public Class Encoding
  ''' ---------------------------------------------------------------------------
  ''' <summary>
  ''' Create an MD5 sum of the given string.
  ''' </summary>
  ''' <param name="password">Unencrypted password to encrypt.</param>
  ''' ---------------------------------------------------------------------------
  Public Function PasswordEncoder(ByVal password As String) As Byte()

    ' get bytes from string
    Dim data As Byte() = New System.Text.UTF8Encoding().GetBytes(password)

    ' calculate md5 hash from input
    Dim md5 As New MD5CryptoServiceProvider()
    Dim result As Byte() = md5.ComputeHash(data)
    Return result

  End Function

  ''' ---------------------------------------------------------------------------
  ''' <summary>
  ''' Converts a string into an arraay of bytes
  ''' </summary>
  ''' <param name="data">String to be converted by semicolon delimiter</param>
  ''' ---------------------------------------------------------------------------
  Public Function String2Bytes(ByVal data As String) As Byte()
    Dim stringArray As String() = data.Split(";".ToCharArray())
    Dim valueArray As Byte() = DirectCast(Array.CreateInstance(GetType(Byte), stringArray.Length), Byte())
    Dim tmp As Byte

    For i As Integer = 0 To stringArray.Length - 1
      If Not String.IsNullOrEmpty(stringArray(i)) AndAlso
         Byte.TryParse(stringArray(i), tmp) Then
        valueArray(i) = tmp
      End If
    Next
    Return valueArray
  End Function

  ''' ---------------------------------------------------------------------------
  ''' <summary>
  ''' Converts an array of bytes into the string
  ''' </summary>
  ''' <param name="data">An array of bytes to be converted</param>
  ''' ---------------------------------------------------------------------------
  Public Overloads Function Bytes2String(ByVal data As Byte()) As String
    Dim result As New Text.StringBuilder

    For i As Integer = 0 To data.Length - 1
      result.Append(data(i) & ";")
    Next

    If result.Length > 0 Then
      result.Remove(result.Length - 1, 1)
    End If
    Return result.ToString
  End Function

End Class
