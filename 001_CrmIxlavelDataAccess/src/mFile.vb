''' <summary>
''' Thin System.IO helpers for folders and files; a failed folder creation puts the exception's
''' message into errmsg instead of throwing, and success leaves errmsg untouched.
''' </summary>
Public Class mFile
    ''创建目录
    Public Shared Sub mCreatePath(ByVal mPath As String, ByRef errmsg As String)
        Try
            If Not System.IO.Directory.Exists(mPath) Then
                System.IO.Directory.CreateDirectory(mPath)
            End If
        Catch ex As Exception
            errmsg = ex.Message
        End Try
    End Sub
    ''文件是否存在
    Public Shared Function mIsExist(ByVal mFileName As String) As Boolean
        Return System.IO.File.Exists(mFileName)
    End Function
End Class
