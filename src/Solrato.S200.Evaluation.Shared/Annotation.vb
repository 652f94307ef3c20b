Imports Solrato.XmlManagement

Public Class Annotation
    Implements ICloneable

    ''' <summary>
    ''' Both attribute names are shared by the annotation element and its comment child elements, so
    ''' Save writes exactly what the XML constructor reads back.
    ''' </summary>
    Private Const _ANNOTATION_ID As String = "id"
    Private Const _ANNOTATION_VALUE As String = "value"
    Private Const _COMMENT_SECTION As String = "comment"

    Public Property Id() As Guid
        Get
            Return Me._id
        End Get
        Set(ByVal value As Guid)
            Me._id = value
        End Set
    End Property
    Private _id As Guid

    Public Property Value() As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            Me._value = value
        End Set
    End Property
    Private _value As String

    ''' <summary>
    ''' Holds extra comments
    ''' </summary>
    Public ReadOnly Property Comments() As List(Of Comment)
        Get
            Return Me._comments
        End Get
    End Property
    Private _comments As List(Of Comment)

    Public Sub New(ByVal id As Guid, ByVal value As String)
        Me.Id = id
        Me.Value = value

        ' The list is created only here, and the XML constructor chains through this one, so it
        ' and Clone can add comments straight away.
        Me._comments = New List(Of Comment)
    End Sub

    Public Sub New(ByVal annotationNode As System.Xml.XmlNode)
        ' The node must carry "id" and "value" attributes; an id that is not a valid GUID string
        ' makes the Guid constructor throw, so no annotation is created.
        Me.New(New Guid(annotationNode.Attributes(_ANNOTATION_ID).Value), annotationNode.Attributes(_ANNOTATION_VALUE).Value)

        ' Every child node is read as a comment, whatever its element name.
        For Each child As System.Xml.XmlNode In annotationNode.ChildNodes
            Me.Comments.Add(New Comment(New Guid(child.Attributes(_ANNOTATION_ID).Value), child.Attributes(_ANNOTATION_VALUE).Value))
        Next
    End Sub

    ''' <summary>
    ''' Attributes go onto the section the caller passes in rather than a new one, and each comment
    ''' becomes a child "comment" element with the same id and value attributes.
    ''' </summary>
    Public Sub Save(ByVal section As XmlSection)
        Dim annotationSection As XmlSection = section

        annotationSection.AddAttribute(_ANNOTATION_ID, Me.Id.ToString)
        annotationSection.AddAttribute(_ANNOTATION_VALUE, Me.Value)

        For Each cmt As Comment In Me.Comments
            Dim commentSection As New XmlSection("<" & _COMMENT_SECTION & "></" & _COMMENT_SECTION & ">", annotationSection.Document)
            commentSection.AddAttribute(_ANNOTATION_ID, cmt.Id.ToString)
            commentSection.AddAttribute(_ANNOTATION_VALUE, cmt.Value)

            annotationSection.AddChildSection(commentSection)
        Next
    End Sub

#Region "ICloneable"

    ''' <summary>
    ''' creates a deep copy of the annotation
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Each comment is rebuilt from its id and value, so editing the clone's comment list
        ' leaves the original's list untouched, while the Id stays the same.
        Dim annot As New Annotation(Me.Id, Me.Value)

        For Each cmt As Comment In Me.Comments
            annot.Comments.Add(New comment(cmt.Id, cmt.Value))
        Next

        Return annot
    End Function

#End Region

End Class
