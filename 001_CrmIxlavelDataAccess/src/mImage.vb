Imports System.Drawing
Imports System.IO
Imports System.Web
Public Class mImage
    ''' <summary>
    ''' Rewinds the stream to 0 first, so the same source stream can be resized more than once. The
    ''' result is a new JPEG MemoryStream, already at position 0, that the caller owns; the sizes
    ''' are rounded to Integer.
    ''' </summary>
    Private Function createThumnail(ByVal ImageStream As Stream, ByVal tWidth As Double, ByVal tHeight As Double) As Stream
        ImageStream.Position = 0
        Dim bitSource As System.Drawing.Image = System.Drawing.Image.FromStream(ImageStream)
        Dim bitTarget As New Bitmap(bitSource, CType(tWidth, Integer), CType(tHeight, Integer))
        Dim _Stream As MemoryStream = New MemoryStream
        bitTarget.Save(_Stream, Drawing.Imaging.ImageFormat.Jpeg)
        bitSource.Dispose()
        bitTarget.Dispose()
        _Stream.Position = 0
        Return _Stream
    End Function
    ''' <summary>
    ''' When mFs is exactly "1" the image comes from the small-image folder; any other value uses
    ''' the full-size folder. The file is always id &amp; ".jpg", so the configured folder paths
    ''' must end with a separator. The JPEG is re-encoded as PNG and written as the whole response
    ''' before the request is ended.
    ''' </summary>
    Public Shared Sub mShowImage(ByVal mId As String, ByRef errmsg As String, ByVal mFs As String)
        Dim mStream As New MemoryStream
        Dim mPath As String
        If mFs = "1" Then
            mPath = mGlobals.mGetConfigure("SmallImagePath") & mId & ".jpg"
        Else
            mPath = mGlobals.mGetConfigure("ImagePath") & mId & ".jpg"
        End If
        Dim bitTarget As Bitmap = Image.FromFile(mPath)
        bitTarget.Save(mStream, Drawing.Imaging.ImageFormat.Png)
        bitTarget.Dispose()
        With HttpContext.Current
            .Response.ClearContent()
            .Response.ContentType = "image/png"
            .Response.BinaryWrite(mStream.ToArray)
            .Response.End()
        End With
        mStream.Close()
    End Sub
    ''' <summary>
    ''' Saves the uploaded image twice under the same id, once at full size and once at half size.
    ''' For example, 800x600 gives 400x300, and 801 wide gives 400.5, which CType rounds to the even
    ''' value 400.
    ''' </summary>
    Public Sub mInputImage(ByRef mStream As Stream, ByVal mId As String, ByRef errmsg As String)
        Dim bitTarget As New Bitmap(mStream)
        mFile.mCreatePath(mGlobals.mGetConfigure("ImagePath"), errmsg)
        mFile.mCreatePath(mGlobals.mGetConfigure("SmallImagePath"), errmsg)
        Dim mPath, mPath1 As String
        mPath = mGlobals.mGetConfigure("ImagePath") & mId & ".jpg"
        mPath1 = mGlobals.mGetConfigure("SmallImagePath") & mId & ".jpg"
        Dim w As Double = bitTarget.Width
        Dim h As Double = bitTarget.Height
        Dim mThumb As Stream
        Try
            ' The full-size copy is also passed through createThumnail, so it is stored as a
            ' re-encoded JPEG and not as the original bytes.
            mThumb = Me.createThumnail(mStream, w, h)
            bitTarget.Dispose()
            bitTarget = New Bitmap(mThumb)
            bitTarget.Save(mPath)

            ' This works only because createThumnail resets mStream.Position to 0; otherwise the
            ' first decode would have left the stream at its end.
            mThumb = Me.createThumnail(mStream, w / 2, h / 2)
            bitTarget.Dispose()
            bitTarget = New Bitmap(mThumb)
            bitTarget.Save(mPath1)
        Catch ex As Exception
            errmsg = ex.Message
        End Try
        bitTarget.Dispose()
    End Sub
End Class
