' Stand-in for ComponentOne's C1.C1Zip (not served by any registry): only what mZip calls,
' doing the work with System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Public Class C1ZipFile
    Private mArchive As ZipArchive
    Private mEntries As C1ZipEntryCollection

    Public Shared Function IsZipFile(ByVal fileName As String) As Boolean
        Try
            Using z As New ZipArchive(File.OpenRead(fileName), ZipArchiveMode.Read)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    Public Sub Open(ByVal fileName As String)
        Close()
        Dim fs As FileStream = File.Open(fileName, FileMode.Open, FileAccess.ReadWrite)
        Try
            mArchive = New ZipArchive(fs, ZipArchiveMode.Update)
        Catch
            fs.Dispose()
            Throw
        End Try
        mEntries = New C1ZipEntryCollection(mArchive)
    End Sub

    Public Sub Create(ByVal fileName As String)
        Close()
        mArchive = New ZipArchive(File.Create(fileName), ZipArchiveMode.Update)
        mEntries = New C1ZipEntryCollection(mArchive)
    End Sub

    Public Sub Close()
        If mArchive IsNot Nothing Then mArchive.Dispose()
        mArchive = Nothing
        mEntries = Nothing
    End Sub

    Public ReadOnly Property Entries() As C1ZipEntryCollection
        Get
            Return mEntries
        End Get
    End Property
End Class

Public Class C1ZipEntry
    Private ReadOnly mEntry As ZipArchiveEntry
    Friend Sub New(ByVal entry As ZipArchiveEntry)
        mEntry = entry
    End Sub
    Public ReadOnly Property FileName() As String
        Get
            Return mEntry.FullName
        End Get
    End Property
End Class

Public Class C1ZipEntryCollection
    Implements IEnumerable
    Private ReadOnly mArchive As ZipArchive
    Friend Sub New(ByVal archive As ZipArchive)
        mArchive = archive
    End Sub

    ' Stores the file under its own name.
    Public Sub Add(ByVal fileName As String)
        mArchive.CreateEntryFromFile(fileName, Path.GetFileName(fileName))
    End Sub

    Public Sub Extract(ByVal entryName As String, ByVal destFileName As String)
        Dim dir As String = Path.GetDirectoryName(Path.GetFullPath(destFileName))
        Directory.CreateDirectory(dir)
        mArchive.GetEntry(entryName).ExtractToFile(destFileName, True)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim list As New ArrayList
        For Each e As ZipArchiveEntry In mArchive.Entries
            list.Add(New C1ZipEntry(e))
        Next
        Return list.GetEnumerator()
    End Function
End Class
