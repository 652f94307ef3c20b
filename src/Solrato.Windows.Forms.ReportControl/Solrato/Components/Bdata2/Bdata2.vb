Imports System.Runtime.InteropServices
Namespace Solrato.Components.Bdata2
''' <summary>
''' The BData2.DLL storage functions the report control uses to read and write its .brp report
''' stores (nested storages and streams in one file). Same declarations as the data management's
''' Bdata2 module; strings cross as LPStr.
''' </summary>
Friend Module Bdata2

    ''' <summary>
    ''' Takes no storage handle and returns the library's last error code as an Integer.
    ''' </summary>
    Public Declare Function dGetLastErr Lib "BData2.DLL" Alias "dGetLastErr" () As Integer

    ''' <summary>
    ''' File names go ByRef as LPStr, so the marshaller converts them to ANSI and copies them back.
    ''' The returned Integer is the handle that the hStg parameters below take.
    ''' </summary>
    Public Declare Function dStgFileCreate Lib "BData2.DLL" Alias "dStgFileCreate" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer) As Integer
    Public Declare Function dStgFileOpen Lib "BData2.DLL" Alias "dStgFileOpen" (<MarshalAs(UnmanagedType.LPStr)> ByRef lpszFName As String, ByVal bBIAFile As Integer, ByVal uiMode As Integer) As Integer
    ''' <summary>
    ''' bSaveAs is an Integer flag passed with lpszSaveAsFName.
    ''' </summary>
    Public Declare Function dStgFileSave Lib "BData2.DLL" Alias "dStgFileSave" (ByVal hStg As Integer, ByVal bSaveAs As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszSaveAsFName As String) As Integer
    Public Declare Function dStgFileClose Lib "BData2.DLL" Alias "dStgFileClose" (ByVal hStg As Integer) As Integer

    ''' <summary>
    ''' Opens a storage by name inside the storage hStg and returns its handle. Release it with
    ''' dStgClose.
    ''' </summary>
    Public Declare Function dStgOpen Lib "BData2.DLL" Alias "dStgOpen" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByVal uiMode As Integer) As Integer
    Public Declare Function dStgClose Lib "BData2.DLL" Alias "dStgClose" (ByVal hStg As Integer) As Integer

    ''' <summary>
    ''' cbWrite is the byte count taken from pv.
    ''' </summary>
    Public Declare Function dStmSave Lib "BData2.DLL" Alias "dStmSave" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pv As String, ByVal cbWrite As Integer) As Integer
    ''' <summary>
    ''' cbMaxRead caps the read, and pcbRead receives the count actually read. dStmGetSize reports a
    ''' stream's size through pdwSize.
    ''' </summary>
    Public Declare Function dStmLoad Lib "BData2.DLL" Alias "dStmLoad" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pv As String, ByVal cbMaxRead As Integer, ByRef pcbRead As Integer) As Integer
    Public Declare Function dStmGetSize Lib "BData2.DLL" Alias "dStmGetSize" (ByVal hStg As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef lpszName As String, ByRef pdwSize As Integer) As Integer

End Module
End Namespace
