Option Strict On
Option Explicit On
Imports Solrato.XmlManagement
Imports System.Xml
Imports Solrato.IO
Imports Solrato.ConfigurationManagement
Imports System.Windows.Forms


''' <summary>
''' Provide handling of annotations.
''' </summary>
Public NotInheritable Class AnnotationHandler
    'menu constants
    Public Const ANNOTATION_MENU As String = "Annotations"
    Public Const ANNOTATION_MENU_REMOVE As String = "Remove annotation"

    'XML file constants
    Private Const _ANNOTATIONS_SECTION As String = "annotations"
    Private Const _ANNOTATION_SECTION As String = "annotation"

    'Ini file constants
    Private Const _ANNOTATIONS_INIFILE_SECTION As String = "Annotations"
    Private Const _ANNOTATIONS_INIFILE_NUMBEROF As String = "NumberOfAnnotations"
    Private Const _ANNOTATION_INIFILE_SECTION As String = "Annotation"
    Private Const _ANNOTATION_INIFILE_ID As String = "Id"
    Private Const _ANNOTATION_INIFILE_VALUE As String = "Value"
    Private Const _ANNOTATION_INIFILE_COMMENT As String = "Comment"
    Private Const _ANNOTATION_INIFILE_COMMENTS As String = "Comments"
    Private Const _ANNOTATIONS_INIFILE As String = "Annotations.ini"

    Private Shared _globalAnnotations As List(Of Annotation)
    Public Shared ReadOnly Property GlobalAnnotations As List(Of Annotation)
        Get
            If (_globalAnnotations Is Nothing) Then
                _globalAnnotations = New List(Of Annotation)
            End If
            Return _globalAnnotations
        End Get

    End Property

    Private Shared _localAnnotations As List(Of Annotation)
    ''' <summary>
    ''' LocalAnnotations always start with values from Preferences
    ''' In some sence LocalAnnotations are only local copies of the GlobalAnnotations
    ''' </summary>
    Public Shared ReadOnly Property LocalAnnotations As List(Of Annotation)
        Get
            If (_localAnnotations Is Nothing) Then
                _localAnnotations = New List(Of Annotation)
            End If
            Return _localAnnotations
        End Get

    End Property

    Private Sub New()
    End Sub
    ''' <summary>
    ''' Saves annotations to ini file.
    ''' </summary>
    Public Shared Sub SaveAnnotationsToIniFile(ByVal annotations As List(Of Annotation), ByVal configuration As IniFile)
        If (annotations IsNot Nothing AndAlso configuration IsNot Nothing) Then
            configuration.SetInteger(_ANNOTATIONS_INIFILE_SECTION, _ANNOTATIONS_INIFILE_NUMBEROF, annotations.Count)

            Dim counterAnnotation As Integer = 0
            Dim counterComment As Integer = 0
            Dim commentString As String = ""
            For Each annoation In annotations
                counterAnnotation += 1  'start from 1
                configuration.SetString(_ANNOTATION_INIFILE_SECTION & counterAnnotation.ToString, _
                        _ANNOTATION_INIFILE_ID, annoation.Id.ToString)
                configuration.SetString(_ANNOTATION_INIFILE_SECTION & counterAnnotation.ToString, _
                        _ANNOTATION_INIFILE_VALUE, annoation.Value)

                'save comments
                For Each comment In annoation.Comments
                    ' The comment counter is not reset per annotation, so comment sections are
                    ' numbered across the whole file: an annotation with two comments writes
                    ' Comment1 and Comment2, and the next annotation's first comment becomes
                    ' Comment3.
                    counterComment += 1 'start from 1
                    configuration.SetString(_ANNOTATION_INIFILE_COMMENT & counterComment.ToString, _
                            _ANNOTATION_INIFILE_ID, comment.Id.ToString)
                    configuration.SetString(_ANNOTATION_INIFILE_COMMENT & counterComment.ToString, _
                            _ANNOTATION_INIFILE_VALUE, comment.Value)
                    If commentString.Length > 0 Then
                        ' The reference string lists section names separated by commas, e.g.
                        ' "Comment1,Comment2"; CreateAnnotationsList splits it on commas and reads
                        ' each entry as a section.
                        commentString = commentString & ",Comment" & counterComment.ToString
                    Else
                        commentString = _ANNOTATION_INIFILE_COMMENT & counterComment.ToString
                    End If
                Next comment

                'create comment reference string
                configuration.SetString(_ANNOTATION_INIFILE_SECTION & counterAnnotation.ToString, _
                                               _ANNOTATION_INIFILE_COMMENTS, commentString)
                ' Cleared so an annotation without comments writes an empty reference string
                ' instead of the previous one's list.
                commentString = ""

            Next annoation

        End If
    End Sub

    ''' <summary>
    ''' Without a document a new one is created; all sections are built in the same document.
    ''' </summary>
    Public Shared Function SaveAnnotations(ByVal annotations As List(Of Annotation), ByVal doc As XmlDocument) As XmlSection
        If doc Is Nothing Then
            doc = New XmlDocument
        End If
        Dim annotationsSection As New XmlSection("<annotations></annotations>", doc)
        If annotations IsNot Nothing Then
            For Each annotation In annotations
                Dim annotationSection As New XmlSection("<annotation></annotation>", doc)
                annotation.Save(annotationSection)
                annotationsSection.AddChildSection(annotationSection)
            Next annotation
        End If
        Return annotationsSection
    End Function

    Public Shared Function CreateAnnotationsList(ByVal myXmlSection As XmlSection) As List(Of Annotation)

        Dim annotations As New List(Of Annotation)
        Dim annotation As Annotation
        If myXmlSection IsNot Nothing Then

            ' Accepts either a section whose root is the annotations element itself or one that
            ' contains an annotations child.
            If myXmlSection.Root.Name = _ANNOTATIONS_SECTION Then
                If myXmlSection.HasChildNodes Then
                    For Each annoationItem As XmlNode In myXmlSection.GetChildNodes
                        annotation = New Annotation(annoationItem)
                        annotations.Add(annotation)
                    Next
                End If
            Else
                If myXmlSection.ContainsSetting(_ANNOTATIONS_SECTION) Then
                    For Each annotationItem As XmlNode In myXmlSection.GetChildNodes(_ANNOTATIONS_SECTION)
                        annotation = New Annotation(annotationItem)
                        annotations.Add(annotation)
                    Next
                End If
            End If
        End If
        Return annotations
    End Function
    Public Shared Function CreateAnnotationsList(ByVal configuration As IniFile) As List(Of Annotation)
        Dim annotations As New List(Of Annotation)
        If configuration IsNot Nothing Then
            'create a list of annotations from the ini-file
            Dim numberOfAnnotations As Integer = configuration.GetInteger(_ANNOTATIONS_INIFILE_SECTION, _ANNOTATIONS_INIFILE_NUMBEROF, 0)
            Dim annotation As Annotation
            Dim comment As Comment
            Dim commentStringList As String = ""

            If numberOfAnnotations > 0 Then
                ' Sections are numbered from 1, matching the counter used when saving. A missing
                ' or malformed Id makes New Guid throw FormatException.
                For i As Integer = 1 To numberOfAnnotations
                    'get every annotation
                    annotation = New Annotation(New Guid(configuration.GetString(_ANNOTATION_INIFILE_SECTION & i.ToString, _ANNOTATION_INIFILE_ID, "")), _
                                                configuration.GetString(_ANNOTATION_INIFILE_SECTION & i.ToString, _ANNOTATION_INIFILE_VALUE, ""))
                    'get comments
                    commentStringList = configuration.GetString(_ANNOTATION_INIFILE_SECTION & i.ToString, _ANNOTATION_INIFILE_COMMENTS, "")
                    'add comments
                    If (Not String.IsNullOrEmpty(commentStringList)) AndAlso commentStringList.Length > 0 Then
                        For Each c In commentStringList.Split(","c)
                            comment = New Comment(New Guid(configuration.GetString(c, _ANNOTATION_INIFILE_ID, "")), _
                                                  configuration.GetString(c, _ANNOTATION_INIFILE_VALUE, ""))
                            annotation.Comments.Add(comment)
                        Next c
                    End If
                    'add annotation
                    annotations.Add(annotation)

                Next i
            Else
                ' With no count in the ini file, the annotations are read from the "annotations"
                ' section of the configuration instead.
                Dim annotationsSection As XmlSection = CType(ConfigurationManager.Instance.GetSection(_ANNOTATIONS_SECTION), XmlSection)
                annotations = CreateAnnotationsList(annotationsSection)
            End If
        End If
        Return annotations
    End Function

    Public Shared Sub GetAnnotationAndCommentById(ByVal annotationId As Guid, ByVal commentId As Guid, ByVal annotations As List(Of Annotation), ByRef annotation As Annotation, ByRef comment As Comment)
        ' Find returns Nothing when no Id matches: an unknown annotation Id makes the next line
        ' throw NullReferenceException, and an unknown comment Id leaves comment as Nothing.
        annotation = annotations.Find(Function(mark) mark.Id = annotationId)
        comment = annotation.Comments.Find(Function(annot) annot.Id = commentId)
    End Sub
    ''' <summary>
    ''' Since annotations contain a list of Comments we need to do a deep copy
    ''' </summary>
    ''' <param name="orginalAnnoations">Original anntation list</param>
    ''' <returns>Cloned annoation list</returns>
    Public Shared Function CloneAnnotaionList(ByVal orginalAnnoations As List(Of Annotation)) As List(Of Annotation)
        Dim cloneList As New List(Of Annotation)
        ' A null list yields an empty list rather than Nothing.
        If orginalAnnoations IsNot Nothing Then
            For Each originalAnnotation In orginalAnnoations
                cloneList.Add(CType(originalAnnotation.Clone, Annotation))
            Next
        End If
        Return cloneList
    End Function

    ''' <summary>
    ''' Gets the preferences (global) annotations
    ''' </summary>
    Public Shared Sub GetPreferenceAnnoations(ByVal appDataFolderPath As String)
        Dim configuration As New Solrato.IO.IniFile(System.IO.Path.Combine(appDataFolderPath, _ANNOTATIONS_INIFILE), _
                                                      True)

        ' Clear and AddRange keep the same list instance, so code holding GlobalAnnotations sees
        ' the reload.
        GlobalAnnotations.Clear()
        GlobalAnnotations.AddRange(CreateAnnotationsList(configuration))

    End Sub


    ''' <summary>
    ''' Edits and updates affected annotations.
    ''' Save status of GlobalAnnotations and in some sence LocalAnnotations
    ''' and optionaly modifies annoationMappings and set status of LocalAnnotations
    ''' annotationMappings may be null, meaning only display Annotations
    ''' </summary>
    ''' <param name="appDataFolderPath">Application Data path</param>
    ''' <param name="ownerForm">Parent form</param>
    ''' <param name="originalAnnotations">List of annotions to edit</param>
    ''' <param name="annoationMappings">List of preferences marks to annoations</param>
    ''' <param name="readOnlyMode">True if external application is runnning and preference should be read only</param>
    ''' <returns>False if Cancel is pushed. True if annoations is saved</returns>
    Public Shared Function EditAndUpdateAnnotations(ByVal appDataFolderPath As String, _
                                                    ByVal ownerForm As Form, _
                                                    ByVal originalAnnotations As List(Of Annotation), _
                                                    ByVal annoationMappings As List(Of Dictionary(Of Annotation, Comment)), _
                                                    ByVal readOnlyMode As Boolean) As Boolean

        'Get GlobalAnnotations
        Dim configuration As New Solrato.IO.IniFile(System.IO.Path.Combine(appDataFolderPath, _ANNOTATIONS_INIFILE), _
                                                      True)

        ' Reloaded from the ini file on every edit, so GlobalAnnotations reflects the file even
        ' when the dialog is cancelled.
        GlobalAnnotations.Clear()
        GlobalAnnotations.AddRange(CreateAnnotationsList(configuration))

        'Clone this list since it may be cancel so the original is not changed
        Dim editedAnnotations As List(Of Annotation) = CloneAnnotaionList(originalAnnotations)

        ' The dialog works on the clone, so Cancel leaves originalAnnotations untouched.
        Using annotationsForm As New EditAnnotationsForm(ownerForm, editedAnnotations)
        annotationsForm.Init(readOnlyMode)

        If (annotationsForm.ShowDialog() = DialogResult.OK) Then
            'Now EditAnnotationsForm is updated with the new values

            'Check if new annotations or comments should be saved to GlobalAnnotations
            'if SaveAnnotationCheckBox is checked
            ' Or LocalAnnotations themselfs
            ' Update the originalAnnotations, but maintain the list reference

            'ids of the edited annotations and comments
            Dim originalIds = New HashSet(Of Guid)(editedAnnotations.Select(Function(m) m.Id))
            ' These id sets are taken after the dialog closes and decide deletion: any original
            ' annotation, comment or mapping whose id is missing here is removed below. Comment
            ' ids are pooled across all annotations, so a comment is kept if its id survives
            ' anywhere.
            Dim originalCommentIds = New HashSet(Of Guid)(
                editedAnnotations.SelectMany(Function(x) x.Comments.Select(Function(n) n.Id)))

            'reset LocalAnnotations and if savecheckbox save to GlobalAnnotations as well
            LocalAnnotations.Clear()
            ' LocalAnnotations holds the edited objects themselves; GlobalAnnotations receives
            ' clones of them.
            LocalAnnotations.AddRange(editedAnnotations)
            If (annotationsForm._globalSaveCheckBox.Checked) Then
                GlobalAnnotations.Clear()
                GlobalAnnotations.AddRange(CloneAnnotaionList(editedAnnotations))
                ' The ini file is written only when the global save box is checked; otherwise
                ' GlobalAnnotations keeps the contents just loaded.
                SaveAnnotationsToIniFile(GlobalAnnotations, configuration)
            End If


            'update mapping from newAndUpdatedAnnotation to originalAnnotations
            'Update the value AND ADD new annotations and comments
            For Each annotation In editedAnnotations
                ' Matched by Id. Existing annotations and comments are updated in place rather
                ' than replaced, so the list and its items stay the same instances that mappings
                ' and callers may hold.
                If originalAnnotations.Exists(Function(m) m.Id = annotation.Id) Then
                    'annotation already exist in origianl. Update
                    Dim originalAnnotation = originalAnnotations.Where(Function(m) m.Id = annotation.Id).First()
                    originalAnnotation.Value = annotation.Value
                    'update comments
                    For Each comment In annotation.Comments
                        If originalAnnotation.Comments.Exists(Function(m) m.Id = comment.Id) Then
                            originalAnnotation.Comments.Where(Function(n) n.Id = comment.Id).First().Value = comment.Value
                        Else
                            ' add new comment
                            originalAnnotation.Comments.Add(New Comment(comment.Id, comment.Value))
                        End If
                    Next
                Else
                    'add new annotation
                    Dim annotationToAdd = New Annotation(annotation.Id, annotation.Value)
                    ' New annotations and comments are copied into fresh objects, so the original
                    ' list shares no instances with the edited clone.
                    For Each comment In annotation.Comments
                        annotationToAdd.Comments.Add(New Comment(comment.Id, comment.Value))
                    Next
                    originalAnnotations.Add(annotationToAdd)
                End If
            Next

            'delete (if any) deleted Annotations
            Dim deletedAnnotations = From m In originalAnnotations _
                                    Where Not originalIds.Contains(m.Id)

            ' ToArray takes a snapshot of the query first; removing from the list while the query
            ' enumerates it would throw InvalidOperationException.
            For Each deletedAnnotation In deletedAnnotations.ToArray
                originalAnnotations.Remove(deletedAnnotation)
            Next

            For Each annotation In originalAnnotations
                Dim deletedComments = From m In annotation.Comments _
                                      Where Not originalCommentIds.Contains(m.Id)
                ' Snapshot for the same reason as above.
                For Each deletedComment In deletedComments.ToArray
                    annotation.Comments.Remove(deletedComment)
                Next
            Next

            'Update any references
            If annoationMappings IsNot Nothing Then
                ' Each mapping loses entries whose annotation was deleted, then entries whose
                ' comment was deleted; the keys are snapshotted before each removal pass.
                For Each mapping In annoationMappings

                    'delete if references annotation not exists
                    Dim annotationsToDelete = From m In mapping.Keys _
                                    Where Not originalIds.Contains(m.Id)

                    For Each deletedAnnotation In annotationsToDelete.ToArray
                        mapping.Remove(deletedAnnotation)
                    Next

                    'delete if references comment not exists
                    Dim mappingToDelete = From m In mapping.Keys _
                    Where Not originalCommentIds.Contains(mapping(m).Id)

                    For Each mapping2Delete In mappingToDelete.ToArray
                        mapping.Remove(mapping2Delete)
                    Next


                Next
            End If

            ' True means OK was pressed, whether or not anything was saved to the ini file.
            Return True
        Else
            Return False
        End If
        End Using

    End Function

End Class
