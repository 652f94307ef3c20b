Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Shared members only. The private constructor prevents instances.
''' </summary>
Public NotInheritable Class KineticsSummaryLoader

#Region "Constants"

    Const KINETICS_SUMMARY_FILE_NAME As String = "Solrato.S200.KinSummary.exe"

#End Region

#Region "Private Members"

    Private Shared _isInstalled As String = Nothing
    Private Shared _kineticsSummaryEXE As String = Nothing

#End Region

#Region "Construction"

    Private Sub New()
        'Do nothing
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The file check is cached as the string "True" or "False", with Nothing meaning not yet
    ''' checked. After the first check, later installs or removals are not seen until the
    ''' application restarts. An empty path always yields False.
    ''' </summary>
    Public Shared ReadOnly Property IsKineticsSummaryInstalled() As Boolean
        Get
            Dim kinsumEXE As String = GetKineticsSummaryEXEPath()
            If kinsumEXE.Length > 0 Then
                If IsNothing(_isInstalled) Then     ' Caching the value not to check the hard disk in each call
                    _isInstalled = (New FileInfo(kinsumEXE)).Exists.ToString()
                End If
            Else
                _isInstalled = "False"
            End If
            Return CBool(_isInstalled)
        End Get
    End Property

    ''' <summary>
    ''' Quoting keeps a file name with spaces as a single argument. An empty name launches the
    ''' tool without a file.
    ''' </summary>
    Public Shared Sub StartKineticsSummary(Optional ByVal resultFileName As String = "")
        If Not String.IsNullOrEmpty(resultFileName) Then
            resultFileName = """" + resultFileName + """"
        End If
        Util.StartExecutable(GetKineticsSummaryEXEPath, resultFileName, False)
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' The path is cached after the first registry read. The "Path" value is concatenated
    ''' directly with the file name, so it must end in a separator: "X\" yields
    ''' "X\Solrato.S200.KinSummary.exe". A missing key or any failure caches an empty string.
    ''' </summary>
    Public Shared ReadOnly Property GetKineticsSummaryEXEPath() As String
        Get
            If _kineticsSummaryEXE Is Nothing Then
                Try
                    Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Solrato\Solrato S200 Evaluation Software\", False)
                    If key Is Nothing Then    'No registry entries 
                        _kineticsSummaryEXE = ""
                    Else
                        _kineticsSummaryEXE = key.GetValue("Path").ToString() + KINETICS_SUMMARY_FILE_NAME
                    End If
                    End Using
                Catch e As Exception
                    _kineticsSummaryEXE = ""
                End Try
            End If
            Return _kineticsSummaryEXE
        End Get
    End Property

#End Region

End Class
