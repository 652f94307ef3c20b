' Loads the product edition and a list of installed updates once, in the shared constructor, from
' two INI-style log files in the application startup folder. It exposes them through shared
' read-only members. Entries of the form id=description from the Updates section of both files are
' merged, sorted and given distinct ids before being stored as UpdateItem objects.
' MergeVersionNumberAndEdition appends the loaded edition to a version string.
Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class SoftwareUpdates
    Private Const _VERSION_LOG_FILE As String = "/SYSTEM/Version.log"
    Private Const _UPDATES_LOG_FILE As String = "/SYSTEM/Updates.log"
    Private Const _VERSION_SECTION As String = "Version"
    Private Const _EDITION_KEY As String = "Edition"
    Private Const _UPDATES_SECTION As String = "Updates"

    Private Class UpdateItem
        Private _id, _description As String

        Public ReadOnly Property Id() As String
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public Sub New(ByVal updateDefinition As String)
            ' Splits at the first = only, so a description may itself contain =.
            Dim updateDefinitionParts() As String = updateDefinition.Split("=".ToCharArray, 2)
            _id = updateDefinitionParts(0)
            _description = updateDefinitionParts(1)
        End Sub

        Public Sub New(ByVal updateId As String, ByVal updateDescription As String)
            _id = updateId
            _description = updateDescription
        End Sub
    End Class

    Private Shared _edition As String = ""
    Private Shared _updates() As UpdateItem

    Public Shared ReadOnly Property Edition() As String
        Get
            Return _edition
        End Get
    End Property

    Public Shared ReadOnly Property Updates() As String()
        Get
            ' Callers get Nothing, not an empty array, when no updates were loaded.
            If _updates Is Nothing OrElse _updates.Length = 0 Then
                Return Nothing
            End If

            Dim descriptions(_updates.Length - 1) As String
            Dim i As Integer
            For i = 0 To _updates.Length - 1
                descriptions(i) = _updates(i).Description
            Next

            Return descriptions
        End Get
    End Property

    Public Shared ReadOnly Property Count() As Integer
        Get
            If _updates Is Nothing Then
                Return 0
            Else
                Return _updates.Length
            End If
        End Get
    End Property

    Public Shared ReadOnly Property IsAvailable() As Boolean
        Get
            Return Not _updates Is Nothing AndAlso _
                _updates.Length > 0
        End Get
    End Property

    Shared Sub New()
        Try
            Dim versionLogFile As IniFile = New IniFile(Application.StartupPath & _VERSION_LOG_FILE, False)
            Dim updatesLogFile As IniFile = New IniFile(Application.StartupPath & _UPDATES_LOG_FILE, False)

            ' The Updates.log edition is only the default for the Version.log lookup, so
            ' Version.log wins whenever it has the key.
            _edition = updatesLogFile.GetString(_VERSION_SECTION, _EDITION_KEY, "")
            _edition = versionLogFile.GetString(_VERSION_SECTION, _EDITION_KEY, _edition)

            Dim updatesFromFiles As New ArrayList
            LoadUpdates(updatesFromFiles, versionLogFile)
            LoadUpdates(updatesFromFiles, updatesLogFile)
            ' Whole id=description strings are sorted case-insensitively, so entries are ordered
            ' by id first.
            updatesFromFiles.Sort(System.Collections.CaseInsensitiveComparer.DefaultInvariant)

            Dim updateItems As New ArrayList

            'First, store all keys here, used to create a unique
            'key if necessary
            Dim keys As New Hashtable(StringComparer.InvariantCultureIgnoreCase)

            For Each updateFromFiles As String In updatesFromFiles
                Dim idAndDescription() As String = updateFromFiles.Split("=".ToCharArray, 2)
                Dim i As Integer = 0
                Dim key As String = idAndDescription(0)

                ' Repeated ids get a numeric suffix: three entries with id U1 become U1, U1#1 and
                ' U1#2.
                While keys.ContainsKey(key) 'look for unique key
                    i += 1
                    key = idAndDescription(0) & "#" & i.ToString
                End While
                keys.Add(key, Nothing)

                updateItems.Add(New UpdateItem(key, idAndDescription(1)))
            Next

            ' With no entries, _updates stays Nothing, so Count is 0 and IsAvailable is False.
            If updateItems.Count > 0 Then
                ReDim _updates(updateItems.Count - 1)
                updateItems.CopyTo(_updates)
            End If
        Catch ex As Exception
            ' A failure is shown to the user, and the shared fields keep whatever was assigned
            ' before it.
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Shared Function MergeVersionNumberAndEdition(ByVal baseNumber As String) As String
        If _edition = "" Then
            Return baseNumber
        End If

        ' baseNumber must not be empty when an edition is loaded, since its last character is read
        ' here.
        Dim lastChar As String = baseNumber.Substring(baseNumber.Length - 1)

        ' A last character that is a digit (codes 48 to 57) or a space takes the edition directly;
        ' anything else gets a colon. With edition B, "2.1" gives "2.1B" and "2.1a" gives
        ' "2.1a:B".
        If Asc(lastChar) >= 48 AndAlso Asc(lastChar) <= 57 OrElse lastChar = " " Then
            Return baseNumber & _edition
        Else
            Return baseNumber & ":" & _edition
        End If
    End Function

    Private Shared Sub LoadUpdates(ByVal updateList As ArrayList, ByVal logFile As IniFile)
        Dim section As String = logFile.GetSection(_UPDATES_SECTION)
        If section Is Nothing Then
            Exit Sub 'not available
        End If

        ' Lines are split on LF only; any CR left from CRLF endings is removed by the Trim calls
        ' below.
        Dim lines() As String = section.Split(ControlChars.Lf)
        For Each update As String In lines
            Dim updateIdAndDescription() As String = update.Split("=".ToCharArray, 2)
            ' Lines without = or with a blank description are skipped, and kept lines are stored
            ' trimmed.
            If updateIdAndDescription.Length <> 2 OrElse updateIdAndDescription(1).Trim.Length <= 0 Then
                Continue For
            Else
                updateList.Add(update.Trim)
            End If
        Next
    End Sub
End Class
