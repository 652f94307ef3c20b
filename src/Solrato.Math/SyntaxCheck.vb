Option Strict Off

Imports System.Runtime.InteropServices
Imports System.Security


''' <summary>
''' Each function passes its text to a matching Bmath2 syntax-check call and turns the returned code
''' into a Boolean, with 0 meaning the text was accepted.
''' </summary>
Public Module SyntaxCheck
    
    ''' <summary>
    ''' Returns True on engine code 0. Otherwise errorMessage gets the engine's text, and
    ''' parsedLength holds whatever the engine set.
    ''' </summary>
    Public Function SyntaxCheckExpression(ByVal expression As String, ByVal parameterDescription As String, ByRef parsedLength As Integer, ByRef errorMessage As String) As Boolean
        ' mBMath2
        Dim message As String = New String(Chr(0), 200)
        ' The buffer and the count 200 go to the engine together, so any text it writes is bounded
        ' by the buffer's size.
        Dim r As Integer = Bmath2.mExpressionSyntaxCheck(expression, parameterDescription, parsedLength, message, 200)
        If (r <> 0) Then
            ' The buffer is handed back untrimmed, so the caller gets it exactly as it stands
            ' after the call.
            errorMessage = message
            Return False
        Else
            ' Unlike the ODE and RIODE checks, success here clears errorMessage, so a stale
            ' message never survives a passing check.
            errorMessage = ""
            Return True
        End If
    End Function
    
    ''' <summary>
    ''' Maps known engine codes to messages; errorMessage is left untouched on success.
    ''' </summary>
    Public Function SyntaxCheckODE(ByVal expression As String, ByVal parameterDescription As String, ByRef errorMessage As String) As Boolean
        ' mBMath2
        Dim r As Integer = Bmath2.mODESyntaxCheck(expression, parameterDescription)
        ' Only the three known codes get fixed texts; any other nonzero code is reported with its
        ' number, so a caller always gets some message on False.
        Select Case r
            Case 0
                Return True
            Case Bmath2.BME_FUNCDESCR
                errorMessage = "Errors in expression."
                Return False
            Case Bmath2.BME_PRMDESCR
                errorMessage = "Errors in parameter description."
                Return False
            Case Bmath2.BME_ODEORDER
                errorMessage = "Too high order of ODE."
                Return False
            Case Else
                errorMessage = ("mODESyntaxCheck returned BME=" & r)
                Return False
        End Select
    End Function
    
    ''' <summary>
    ''' It takes no parameter description and, like SyntaxCheckODE, leaves errorMessage as it was
    ''' when the check passes.
    ''' </summary>
    Public Function SyntaxCheckRIODE(ByVal expression As String, ByRef errorMessage As String) As Boolean
        Dim noOdes As Integer
        ' mBMath2
        Dim r As Integer = Bmath2.mRIODESyntaxCheck(expression, noOdes)
        ' It checks the same codes as SyntaxCheckODE, plus one for the restart description.
        Select Case r
            Case 0
                Return True
            Case Bmath2.BME_FUNCDESCR
                errorMessage = "Errors in expression."
                Return False
            Case Bmath2.BME_PRMDESCR
                errorMessage = "Errors in parameter description."
                Return False
            Case Bmath2.BME_ODEORDER
                errorMessage = "Too high order of ODE."
                Return False
            ' Besides the ODE codes, RIODE checking adds -42 for the restart description.
            Case Bmath2.BME_RESTARTDESC
                errorMessage = "Errors in restart description."
                Return False
            Case Else
                errorMessage = ("mODESyntaxCheck returned BME=" & r)
                Return False
        End Select
    End Function
End Module
