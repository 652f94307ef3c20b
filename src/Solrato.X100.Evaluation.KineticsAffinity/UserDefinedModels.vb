Imports Solrato.XmlManagement

''' <summary>
''' Keeps each user-defined model as one XmlSection. List order is the order in which models are
''' saved and searched.
''' </summary>
Friend Class UserDefinedModels
    Implements IEnumerable

    Private _models As ArrayList

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a new (empty) UserDefinedModels object.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Sub New()
        _models = New ArrayList()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Opens a new file containing user defined models.
    ''' </summary>
    ''' <param name="fileName">User defined models text file.</param>
    ''' <returns>True if successful, otherwise false.</returns>
    ''' -----------------------------------------------------------------------------
    Friend Function OpenFromFile(ByVal fileName As String) As Boolean
        Return OpenFromFileInternal(fileName)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Opens from the default file name.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Function OpenFromFile() As Boolean
        Return OpenFromFileInternal(KinAffSettings.UserDefinedModelsFile)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Opens from a specified file name.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function OpenFromFileInternal(ByVal fileName As String) As Boolean
        ' A missing file is the only case that returns False. Read and parse errors surface as
        ' exceptions.
        If System.IO.File.Exists(fileName) = False Then
            Return False
        End If

        ' load document
        Dim r As System.IO.StreamReader
        r = System.IO.File.OpenText(fileName)
        Dim s As String = r.ReadToEnd()
        r.Close()

        ' parse document
        Dim doc As XmlSection
        doc = New XmlSection(s)

        ' The list is cleared only after the document has been built, so an exception while
        ' reading or parsing leaves the current models in place. Loading replaces the list and
        ' never merges.
        _models.Clear()
        ' Each child of the root element becomes one model.
        For Each n As System.Xml.XmlNode In doc.GetChildNodes()
            _models.Add(New XmlSection(n))
        Next
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Saves the user defined models to a file.
    ''' </summary>
    ''' <param name="fileName">User defined models text file.</param>
    ''' <returns>True if successful, otherwise false.</returns>
    ''' -----------------------------------------------------------------------------
    Friend Function SaveToFile(ByVal fileName As String) As Boolean
        Return SaveToFileInternal(fileName)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>Saves the user defined models to the default file.</summary>
    ''' <returns>True if successful, otherwise false.</returns>
    ''' -----------------------------------------------------------------------------
    Friend Function SaveToFile() As Boolean
        ' Only the default-file save clears the model creators first. Saving to another file
        ' leaves them alone.
        KineticsAffinity.ClearModelCreators()
        Return SaveToFileInternal(KinAffSettings.UserDefinedModelsFile)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>Saves the user defined models to a file.</summary>
    ''' <param name="fileName">User defined models text file.</param>
    ''' -----------------------------------------------------------------------------
    Private Function SaveToFileInternal(ByVal fileName As String) As Boolean
        Dim doc As XmlSection
        ' The root element is rebuilt on every save, and the models become its children in
        ' list order.
        doc = New XmlSection("<UserDefinedModels></UserDefinedModels>")
        Dim m As XmlSection
        For Each m In _models
            doc.AddChildSection(m)
        Next

        ' File.Delete does nothing when the file does not exist, so the first save needs no
        ' check.
        System.IO.File.Delete(fileName)
        Dim w As System.IO.StreamWriter
        w = System.IO.File.CreateText(fileName)
        w.Write(doc.ToXml())
        w.Close()
        Return True
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the user defined model with a specified name and type.
    ''' </summary>
    ''' <param name="name">Model name.</param>
    ''' <param name="type">Kinetics/affinity mode.</param>
    ''' <returns>The model or Nothing if there is no match.</returns>
    ''' -----------------------------------------------------------------------------
    Friend Function Item(ByVal name As String, ByVal type As EnumsAndHelp.KineticsAffinityMode) As XmlSection
        Dim m As XmlSection
        ' Name matching ignores case, and the first match in list order wins. Enum.Parse on
        ' the Type attribute is case sensitive and throws for text that is neither a member
        ' name nor a number, ending the search with an exception. name must not be Nothing
        ' once the list has entries.
        For Each m In _models
            ' XML is case sensitive, so compare by converting all to uppercase.
            If m.GetAttribute("Name").Value.ToUpper() = name.ToUpper() _
            AndAlso CType([Enum].Parse(GetType(EnumsAndHelp.KineticsAffinityMode), m.GetAttribute("Type").Value), EnumsAndHelp.KineticsAffinityMode) = type Then
                Return m
            End If
        Next
        Return Nothing
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the index of a model.
    ''' </summary>
    ''' <param name="modelSection">Model XML section.</param>
    ''' <returns>Index of the model.</returns>
    ''' -----------------------------------------------------------------------------
    Friend Function IndexOf(ByVal modelSection As XmlSection) As Integer
        ' Compares entries with Equals and returns -1 when the section is not in the list.
        Return _models.IndexOf(modelSection)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Removes a user defined model.
    ''' </summary>
    ''' <param name="index">Index of the model to be removed.</param>
    ''' -----------------------------------------------------------------------------
    Friend Sub RemoveAt(ByVal index As Integer)
        ' Throws ArgumentOutOfRangeException when index is below 0 or not less than the count.
        _models.RemoveAt(index)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>Removes a user defined model.</summary>
    ''' <param name="modelSection">Model XML section.</param>
    ''' -----------------------------------------------------------------------------
    Friend Sub Remove(ByVal modelSection As XmlSection)
        ' Does nothing when the section is not in the list, and removes only the first
        ' occurrence.
        _models.Remove(modelSection)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>Adds a user defined model.</summary>
    ''' <param name="modelSection">Model section.</param>
    ''' -----------------------------------------------------------------------------
    Friend Sub Add(ByVal modelSection As XmlSection)
        ' Duplicates are not rejected. A second model with the same name and mode is never
        ' returned by Item, which stops at the first match.
        _models.Add(modelSection)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>Gets an enumerator.</summary>
    ''' <returns>An enumerator.</returns>
    ''' <remarks>
    ''' This enables the use of For Each.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Function GetEnumerator() As System.Collections.IEnumerator _
    Implements System.Collections.IEnumerable.GetEnumerator
        ' The ArrayList enumerator throws if the list changes during enumeration, so do not
        ' Add or Remove inside a For Each over this collection.
        Return _models.GetEnumerator()
    End Function
End Class
