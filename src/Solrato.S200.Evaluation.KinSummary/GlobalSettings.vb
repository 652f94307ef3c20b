' Holds process-wide thumbnail scale settings and the KD display flag in shared fields, and loads
' or saves them to an INI file in the user application data folder. LoadSettings passes the
' current values as defaults, so keys missing from the file keep what was already set. Until
' LoadSettings runs, the values are the built-in initial ones. Both methods swallow every
' exception, so a missing or unreadable file never stops the program.
Imports System.IO
Imports Solrato.S200.Evaluation.EvaluationManagement
Imports Solrato.S200.Evaluation.KineticsAffinity

Friend Class GlobalSettings

    Private Shared _thumbnails As New ThumbnailSettings()
    Friend Shared ReadOnly Property Thumbnails() As ThumbnailSettings
        Get
            Return _thumbnails
        End Get
    End Property

    ''' <summary>
    ''' Defaults to True until the INI file supplies a value.
    ''' </summary>
    Private Shared _DisplayKD As Boolean = True
    Friend Shared Property DisplayKD() As Boolean
        Get
            Return _DisplayKD
        End Get
        Set(ByVal Value As Boolean)
            _DisplayKD = Value
        End Set
    End Property

    Private Const _INI_FILE_NAME As String = "KinSummaryPreferences.ini"
    Private Const _INI_SECTION_PREFERENCES As String = "Preferences"

    Private Const _RESP_VS_CONC_PREFIX As String = "RespVsConc"
    Private Const _SENSORGRAM_PREFIX As String = "Sensorgram"
    Private Const _DISPLAY_KD As String = "DisplayKD"


    Public Shared Sub LoadSettings()
        ' Any exception ends loading at that point. Settings assigned before the failure keep
        ' their new values, and later ones keep their previous values.
        Try
            Dim fn As String = Path.Combine( _
                    EvaluationManager.GetSpecialFolder( _
                    EvaluationManager.SpecialFolder.UserApplicationDataFolder), _
                    _INI_FILE_NAME)

            Dim ini As New Solrato.IO.IniFile(fn, False)

            ' The existing scale is passed in as the fallback for keys the file lacks.
            Thumbnails.RespVsConcScale = New ThumbnailScaleSettings(ini, _INI_SECTION_PREFERENCES, _
                    _RESP_VS_CONC_PREFIX, Thumbnails.RespVsConcScale)

            Thumbnails.SensorgramScale = New ThumbnailScaleSettings(ini, _INI_SECTION_PREFERENCES, _
                    _SENSORGRAM_PREFIX, Thumbnails.SensorgramScale)

            DisplayKD = ini.GetBoolean(_INI_SECTION_PREFERENCES, _
                                                _DISPLAY_KD, DisplayKD)

        Catch ex As Exception
            '' don't throw error
        End Try
    End Sub


    Public Shared Sub SaveSettings()
        Try
            Dim fn As String = Path.Combine( _
                    EvaluationManager.GetSpecialFolder( _
                    EvaluationManager.SpecialFolder.UserApplicationDataFolder), _
                    _INI_FILE_NAME)

            ' Each scale and the flag are written under the same section and prefixes that
            ' LoadSettings reads, so a save followed by a load round-trips them.
            Dim ini As New Solrato.IO.IniFile(fn, True)

            Thumbnails.RespVsConcScale.Save(ini, _INI_SECTION_PREFERENCES, _RESP_VS_CONC_PREFIX)
            Thumbnails.SensorgramScale.Save(ini, _INI_SECTION_PREFERENCES, _SENSORGRAM_PREFIX)
            ini.SetBoolean(_INI_SECTION_PREFERENCES, _DISPLAY_KD, DisplayKD)

        Catch ex As Exception
            '' don't throw error
        End Try
    End Sub



End Class
