' Keeps an in-memory list of XML sections, each describing one user-defined model. The list is
' loaded from and written back to an XML file, which is either a named file or the configured
' default. Loading replaces the list with the child nodes of the file's root section. Saving wraps
' every entry as a child of a new "UserDefinedModels" section and overwrites the file. Callers can
' enumerate, look up, add and remove sections directly, and changes reach disk only when a save is
' called.
Imports System.Collections
Imports System.IO
Imports System.Xml
Imports Solrato.XmlManagement

Friend Class UserDefinedModels
    Implements IEnumerable

    Private _models As ArrayList

    Friend Sub New()
        _models = New ArrayList
    End Sub

    Friend Function OpenFromFile(ByVal fileName As String) As Boolean
        Return OpenFromFileInternal(fileName)
    End Function

    Friend Function OpenFromFile() As Boolean
        Return OpenFromFileInternal(KinAffSettings.UserDefinedModelsFile)
    End Function

    Private Function OpenFromFileInternal(ByVal fileName As String) As Boolean
        ' A missing file returns False and leaves the current list untouched.
        If Not File.Exists(fileName) Then
            Return False
        End If
        Dim sr As StreamReader = File.OpenText(fileName)
        Dim s As String = sr.ReadToEnd
        sr.Close()
        Dim section As XmlManagement.XmlSection = New Solrato.XmlManagement.XmlSection(s, New XmlDocument)
        ' The list is cleared only after the file has been read and parsed, so an exception in
        ' either step keeps the previous models.
        _models.Clear()
        For Each node As XmlNode In section.GetChildNodes
            _models.Add(Util.CreateSection(node))
        Next
        Return True
    End Function

    Friend Function SaveToFile(ByVal fileName As String) As Boolean
        Return SaveToFileInternal(fileName)
    End Function

    Friend Function SaveToFile() As Boolean
        '  Each time the file is saved we need to ensure that we do not
        '  keep user define model creators in memory.
        ClearModelCreators()
        'Save to disk
        Return SaveToFileInternal(KinAffSettings.UserDefinedModelsFile)
    End Function

    Private Function SaveToFileInternal(ByVal fileName As String) As Boolean
        Dim xDoc As New XmlDocument
        Dim _section As XmlSection = Util.CreateSection("UserDefinedModels", xDoc)
        For Each section As XmlSection In _models
            _section.AddChildSection(section)
        Next
        ' File.Delete does nothing when the file is absent. The method returns True in every
        ' completed case, so write failures surface as exceptions rather than False.
        File.Delete(fileName)
        Dim sw As StreamWriter = File.CreateText(fileName)
        sw.Write(_section.ToXml())
        sw.Close()
        Return True
    End Function

    Friend Function Item(ByVal name As String, ByVal type As EnumsAndHelp.KineticsAffinityMode) As XmlSection
        For Each section As XmlSection In _models
            ' Names are compared upper-cased, so "abc" matches "ABC". The Type attribute holds an
            ' enum member name that is parsed and compared numerically with the requested mode,
            ' and Enum.Parse throws if it is not a valid member.
            If section.GetAttribute("Name").Value.ToUpper = name.ToUpper AndAlso _
                CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), section.GetAttribute("Type").Value), Integer) = type Then
                Return section
            End If
        Next
        Return Nothing
    End Function

    Friend Function IndexOf(ByVal modelSection As XmlSection) As Integer
        Return _models.IndexOf(modelSection)
    End Function

    Friend Sub RemoveAt(ByVal index As Integer)
        _models.RemoveAt(index)
    End Sub

    Friend Sub Remove(ByVal modelSection As XmlSection)
        _models.Remove(modelSection)
    End Sub

    Friend Sub Add(ByVal modelSection As XmlSection)
        _models.Add(modelSection)
    End Sub

    Friend Function GetEnumerator() As System.Collections.IEnumerator Implements _
                    System.Collections.IEnumerable.GetEnumerator
        Return _models.GetEnumerator
    End Function

End Class
