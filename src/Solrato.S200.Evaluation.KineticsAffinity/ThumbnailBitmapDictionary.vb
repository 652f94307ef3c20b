Imports System.Runtime.Serialization

Imports Solrato.S200.SharedModules


''' <summary>
''' Renders the chart once in four sizes and writes them as PNG to a temporary file, so the
''' bitmaps are not held in memory. Each Create reads the file again.
''' </summary>
Friend Class ThumbnailBitmapDictionary : Implements IDisposable

    Private _file As IO.TempFile

#Region "Constructor"

    ''' <summary>
    ''' Constructor Create the Dictionary save it to a file
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <param name="chart"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal settings As ThumbnailSettings, ByVal chart As AxBchartLib.AxBchart)
        ' Disposing the dictionary frees the in-memory bitmaps after saving. From then on only
        ' the file holds them.
        Using dictionary As BitmapDictionary = CreateGraphBitmapsForFit(settings, chart)
            ' The temporary file is made only after all four renders succeed.
            _file = New IO.TempFile("bd")
            dictionary.Save(_file.TempFileName)
        End Using

    End Sub

#End Region

#Region "IDisposable"
    Private _disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposedValue Then
            If disposing Then
                If _file IsNot Nothing Then
                    _file.Dispose()
                End If
            End If
            ' Cleared even when not disposing. After Dispose, Create throws a
            ' NullReferenceException.
            _file = Nothing
        End If
        Me._disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Create a bitmap and remove it from the List
    ''' </summary>
    ''' <param name="bitmapType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Create(ByVal bitmapType As ThumbnailBitmapType) As Drawing.Bitmap
        ' Every call builds fresh bitmaps from the file, and the file is never changed. The
        ' same type can be created again, and the caller owns the returned bitmap.
        Using dictionary As BitmapDictionary = BitmapDictionary.Open(Me._file.TempFileName)
            ' A type that is not in the file throws a KeyNotFoundException.
            Dim currentBitmap As Drawing.Bitmap = dictionary(bitmapType)
            ' Removing the entry keeps the Using block from disposing the returned bitmap.
            ' Only the other three are disposed.
            dictionary.Remove(bitmapType)
            Return currentBitmap
        End Using
    End Function

#Region "Create Thumbnail"
    ''' <summary>
    ''' Creates the bitmaps for each fit.
    ''' </summary>
    ''' <param name="chart">where to display the bitmap</param>
    ''' <remarks></remarks>
    Private Shared Function CreateGraphBitmapsForFit(ByVal settings As ThumbnailSettings, ByVal chart As AxBchartLib.AxBchart) As BitmapDictionary
        Dim dictionary As New BitmapDictionary()

        'reset axix labeling to default values, as may be modified in Advanced
        Call Solrato.Data.DataManagementBase.BChart5.cTickSetLabelFormat(chart.lChart, 0, 0)
        Call Solrato.Data.DataManagementBase.BChart5.cTickSetLabelFormat(chart.lChart, 2, 0)

        Dim bitmap As Drawing.Bitmap

        ' Util.CreateBitmap takes the height before the width.
        bitmap = Util.CreateBitmap(chart, settings.ThumbNailHeight, settings.ThumbNailWidth)
        dictionary.Add(ThumbnailBitmapType.Standard, bitmap)

        Call Solrato.Data.DataManagementBase.BChart5.cTickSetLabelFormat(chart.lChart, 0, 1)
        Call Solrato.Data.DataManagementBase.BChart5.cTickSetLabelFormat(chart.lChart, 2, 1)

        bitmap = Util.CreateBitmap(chart, settings.SmallThumbNailHeight, settings.SmallThumbNailWidth)
        dictionary.Add(ThumbnailBitmapType.Small, bitmap)

        ' Compact sizes scale the standard size. Convert.ToInt32 rounds half to even, so 125 *
        ' 0.5 = 62.5 gives 62.
        Dim factor As Double = settings.CompactThumbNailFactor
        bitmap = Util.CreateBitmap(chart, Convert.ToInt32(settings.ThumbNailHeight * factor), Convert.ToInt32(settings.ThumbNailWidth * factor))
        dictionary.Add(ThumbnailBitmapType.CompactStandard, bitmap)

        factor = settings.SmallThumbNailFactor
        bitmap = Util.CreateBitmap(chart, Convert.ToInt32(settings.ThumbNailHeight * factor), Convert.ToInt32(settings.ThumbNailWidth * factor))
        dictionary.Add(ThumbnailBitmapType.SmallStandard, bitmap)


        Return dictionary

    End Function
#End Region

#Region "Nested Class BitmapDictionary"

    ''' <summary>
    ''' Marked serializable, but Save and Open write their own format instead.
    ''' </summary>
    <Serializable()> Private Class BitmapDictionary
        Inherits Generic.Dictionary(Of ThumbnailBitmapType, Drawing.Bitmap)
        Implements IDisposable

#Region "Constructor"
        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor for the use with a Binaryserialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Needed by serialization of a Dictionary-derived type.
            MyBase.New(info, context)
        End Sub

#Region "IDisposable"
        Private _disposedValue As Boolean = False        ' To detect redundant calls

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    For Each bitmap As Drawing.Bitmap In Me.Values
                        bitmap.Dispose()
                    Next
                End If
                ' Runs even when not disposing. The dictionary is always left empty.
                Me.Clear()
            End If
            Me._disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

#Region "IO Serialisation"
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub


        ''' <summary>
        ''' Layout: Int32 count, then for each entry an Int32 key, an Int32 byte length and the
        ''' PNG bytes. Open must read them in this order.
        ''' </summary>
        Public Sub Save(ByVal filename As String)
            Using writer As New System.IO.BinaryWriter(System.IO.File.Create(filename))
                writer.Write(Me.Count)
                For Each entry As Generic.KeyValuePair(Of ThumbnailBitmapType, Drawing.Bitmap) In Me
                    writer.Write(CInt(entry.Key))
                    Using stream As New System.IO.MemoryStream()
                        ' PNG keeps the pixels without loss.
                        entry.Value.Save(stream, Drawing.Imaging.ImageFormat.Png)
                        Dim bytes As Byte() = stream.ToArray()
                        writer.Write(bytes.Length)
                        writer.Write(bytes)
                    End Using
                Next
            End Using
        End Sub

        Public Shared Function Open(ByVal filename As String) As BitmapDictionary
            Dim newBitmapDictionary As New BitmapDictionary()
            ' Throws if the file no longer exists.
            Using reader As New System.IO.BinaryReader(System.IO.File.Open(filename, System.IO.FileMode.Open))
                Dim count As Integer = reader.ReadInt32()
                ' A count of 0 gives an empty dictionary.
                For index As Integer = 1 To count
                    ' The key is cast without checking that it is a defined
                    ' ThumbnailBitmapType.
                    Dim key As ThumbnailBitmapType = CType(reader.ReadInt32(), ThumbnailBitmapType)
                    Dim length As Integer = reader.ReadInt32()
                    ' GDI+ needs the stream for the bitmap's lifetime, so the MemoryStream is
                    ' left open. A repeated key throws an ArgumentException.
                    newBitmapDictionary.Add(key, New Drawing.Bitmap(New System.IO.MemoryStream(reader.ReadBytes(length))))
                Next
            End Using
            Return newBitmapDictionary
        End Function
#End Region

    End Class

#End Region


End Class
