Imports System.IO
Imports C1.C1Zip
Public Class mZip
    ''' <summary>
    ''' Created in New; mOpenZip or mCreateZip has to run before entries are added or extracted, and
    ''' mClose ends the use of the archive.
    ''' </summary>
    Private m_Zip As C1ZipFile
    ''' <summary>
    ''' The Boolean result of IsZipFile is returned as the text "True" or "False".
    ''' </summary>
    Public Function mIsZip(ByVal mFileName As String) As String
        mIsZip = C1ZipFile.IsZipFile(mFileName)
    End Function
    ''打开压缩包
    Public Sub mOpenZip(ByRef errmsg As String, ByVal mFileName As String)
        Try
            m_Zip.Open(mFileName)
        Catch
            errmsg = "无效文件"
            Exit Sub
        End Try

    End Sub
    ''新建压缩包
    Public Sub mCreateZip(ByVal mFilesName As String)
        m_Zip.Create(mFilesName)
    End Sub
    ''添加文件
    Public Sub mAddFile(ByRef errmsg As String, ByVal mFiles() As String)
        For Each str As String In mFiles
            ' Paths for which mFile.mIsExist returns false are skipped without notice.
            If mFile.mIsExist(str) Then
                m_Zip.Entries.Add(str)
            End If
        Next
    End Sub
    ''解压文件
    Public Sub mExtract(ByVal mFilePath As String, ByRef mExtract As ArrayList)
        Dim errmsg As String
        mFile.mCreatePath(mFilePath, errmsg)
        For Each ze As C1ZipEntry In m_Zip.Entries
            Dim mName As String
            mName = ze.FileName
            ' The target is mFilePath joined directly to the entry name, so mFilePath must end
            ' with a separator. An entry is extracted and added to mExtract only if its resolved
            ' path lies inside mFilePath, so an entry named "../x.txt" is skipped.
            If mIsInside(mFilePath, mFilePath & mName) Then
                m_Zip.Entries.Extract(mName, mFilePath & mName)
                mExtract.Add(mFilePath & mName)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Both paths are resolved to full paths, and an empty base means the current directory with a
    ''' trailing separator. The target must be strictly longer than the root and start with it,
    ''' compared case-insensitively; any error while resolving a path gives False.
    ''' </summary>
    Private Function mIsInside(ByVal mBase As String, ByVal mTarget As String) As Boolean
        Dim mRoot As String
        Dim mFull As String
        Try
            If mBase = "" Then
                mRoot = Path.GetFullPath(".")
                If Not mRoot.EndsWith(Path.DirectorySeparatorChar.ToString) Then
                    mRoot = mRoot & Path.DirectorySeparatorChar
                End If
            Else
                mRoot = Path.GetFullPath(mBase)
            End If
            mFull = Path.GetFullPath(mTarget)
        Catch
            Return False
        End Try
        Return mFull.Length > mRoot.Length AndAlso mFull.ToLower().StartsWith(mRoot.ToLower())
    End Function
    ''关闭压缩包
    Public Sub mClose()
        m_Zip.Close()
    End Sub
    Public Sub New()
        m_Zip = New C1ZipFile
    End Sub
End Class
