' Reads the product edition and the list of installed updates once, in the shared constructor,
' from two INI logs in the application startup folder, and exposes them through shared read-only
' members. Each file's Updates section is collected by LoadUpdates, the combined lines are sorted,
' and repeated ids are renamed before becoming UpdateItem objects. Version.log takes priority over
' Updates.log for the edition. Any load error is shown in a message box, and the members keep
' whatever values were set before the failure.
Imports System.Windows.Forms
Imports System.Collections


Public Class SoftwareUpdates

    Private Const _VERSION_LOG_FILE As String = "/SYSTEM/Version.log"
    Private Const _UPDATES_LOG_FILE As String = "/SYSTEM/Updates.log"
    Private Const _VERSION_SECTION As String = "Version"
    Private Const _EDITION_KEY As String = "Edition"
    Private Const _UPDATES_SECTION As String = "Updates"

    Private Shared _edition As String = ""
    ''' <summary>
    ''' Stays Nothing when no update lines exist or loading fails, so Updates can return Nothing
    ''' while Count gives 0 and IsAvailable gives False.
    ''' </summary>
    Private Shared _updates() As SoftwareUpdates.UpdateItem


    Public Shared ReadOnly Property Edition() As String
        Get
            Return _edition
        End Get
    End Property

    Public Class UpdateItem
        Private _id As String
        Private _description As String

        ''' <summary>
        ''' Splits at the first "=" only, so "U1=Fix=A" gives id "U1" and description "Fix=A"; the
        ''' text must contain an "=".
        ''' </summary>
        Public Sub New(ByVal updateDefinition As String)
            Dim splitString As String() = updateDefinition.Split("=".ToCharArray(), 2)
            _id = splitString(0)
            _description = splitString(1)
        End Sub

        Public Sub New(ByVal updateId As String, ByVal updateDescription As String)
            _id = updateId
            _description = updateDescription
        End Sub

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

    End Class

    Public Shared ReadOnly Property Updates() As SoftwareUpdates.UpdateItem()
        Get
            Return _updates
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
            Return (Not _updates Is Nothing) AndAlso _updates.Length > 0
        End Get
    End Property

    Shared Sub New()
        Try
            Dim versionFile As New IniFile(Application.StartupPath + _VERSION_LOG_FILE, False)
            Dim updatesFile As New IniFile(Application.StartupPath + _UPDATES_LOG_FILE, False)

            ' The Updates.log edition becomes the default for the Version.log lookup, so
            ' Version.log wins whenever it has the key.
            _edition = updatesFile.GetString(_VERSION_SECTION, _EDITION_KEY, "")
            _edition = versionFile.GetString(_VERSION_SECTION, _EDITION_KEY, _edition)

            Dim updates As New ArrayList
            LoadUpdates(updates, versionFile)
            LoadUpdates(updates, updatesFile)
            ' Each string is "id=description", so sorting whole lines orders mainly by id,
            ' ignoring case.
            updates.Sort(CaseInsensitiveComparer.DefaultInvariant)

            Dim updateItems As New ArrayList
            ' Ignoring case here makes "ab" and "AB" count as the same id.
            Dim keys As New Hashtable(StringComparer.InvariantCultureIgnoreCase)
            For Each def As String In updates
                Dim splitDefinition As String() = def.Split("=".ToCharArray(), 2)

                Dim i As Integer = 0
                Dim proposedName As String = splitDefinition(0)
                ' Repeated ids get a counter, so three lines with id "X" become "X", "X#1" and
                ' "X#2".
                While keys.ContainsKey(proposedName)
                    i += 1
                    proposedName = splitDefinition(0) + "#" + i.ToString()
                End While
                keys.Add(proposedName, proposedName)

                updateItems.Add(New UpdateItem(proposedName, splitDefinition(1)))
            Next

            ' With no items the array is left as Nothing rather than made empty.
            If updateItems.Count > 0 Then
                ReDim _updates(updateItems.Count - 1)
                updateItems.CopyTo(_updates)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Appends the edition directly after a trailing digit or space and after ":" otherwise, so
    ''' "1.2" with edition "B" gives "1.2B" and "1.2a" gives "1.2a:B". baseNumber must be non-empty
    ''' when an edition is set.
    ''' </summary>
    Public Shared Function MergeVersionNumberAndEdition(ByVal baseNumber As String) As String
        Dim result As String

        If _edition = "" Then
            result = baseNumber
        Else
            Dim last As String = baseNumber.Substring(baseNumber.Length - 1)

            If Asc(last) >= Asc("0"c) AndAlso Asc(last) <= Asc("9"c) OrElse last = " " Then
                result = baseNumber & _edition
            Else
                result = baseNumber & ":" & _edition
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Splits the section text on line feeds and keeps a trimmed line only if it has an "="
    ''' followed by non-blank text; trimming also removes any carriage return. A missing section
    ''' adds nothing.
    ''' </summary>
    Private Shared Sub LoadUpdates(ByVal array As ArrayList, ByVal iniFile As IniFile)
        Dim updates As String = iniFile.GetSection(_UPDATES_SECTION)

        If Not updates Is Nothing Then
            Dim updateList As String() = updates.Split(ControlChars.Lf)

            For Each groupDef As String In updateList
                Dim splitDefinition() As String = groupDef.Split("=".ToCharArray(), 2)
                If splitDefinition.Length = 2 AndAlso splitDefinition(1).Trim.Length > 0 Then
                    array.Add(groupDef.Trim)
                End If
            Next
        End If
    End Sub
End Class
