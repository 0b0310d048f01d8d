Imports System.Drawing
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports Crm_Ixlavel.DataAccess
Imports Xunit

' The library's helpers. The verification code and the image store go through the example site,
' served by the test command on 127.0.0.1:8080.
Public Class DataAccessTests
    Private Const Site As String = "http://127.0.0.1:8080/example.axd"

    ''' <summary>
    ''' RndNum is only checked for shape here: six characters from digits and capital letters. The
    ''' image comes from a separate request, so the test never compares the drawn characters with
    ''' this string.
    ''' </summary>
    <Fact> Public Sub VerificationCodeIsDrawnIntoThePngResponse()
        Dim code As String = ValidateCode.RndNum(6)
        Assert.Matches("^[0-9A-Z]{6}$", code)
        Dim data() As Byte = New WebClient().DownloadData(Site & "?do=code")
        Using img As Image = Image.FromStream(New MemoryStream(data))
            Assert.Equal(Imaging.ImageFormat.Png.Guid, img.RawFormat.Guid)
            ' The server must produce an image exactly 72 pixels wide, so any change to its
            ' drawing size breaks this assertion.
            Assert.Equal(4 * 18, img.Width)
            ' The code is drawn over the background, so its strokes stay plain red across the image.
            Dim bmp As New Bitmap(img)
            Dim red As Integer = 0
            ' The scan skips the leftmost 24 columns and covers every row of the rest. A pixel
            ' counts as red only when R is above 240 and both G and B are below 40, so blended or
            ' anti-aliased pixels are not counted.
            For x As Integer = 24 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    Dim c As Color = bmp.GetPixel(x, y)
                    If c.R > 240 AndAlso c.G < 40 AndAlso c.B < 40 Then red += 1
                Next
            Next
            ' One matching pixel is enough, so this proves only that some near-pure red was drawn,
            ' not which characters.
            Assert.True(red > 0)
        End Using
    End Sub

    ''' <summary>
    ''' The PNG bytes are posted raw and the server replies "saved " followed by the id. It then
    ''' stores a full-size copy and a half-size copy under small/, both named after the id with a
    ''' .jpg extension, and serves them back through do=show.
    ''' </summary>
    <Fact> Public Sub UploadedImageIsStoredFullAndHalfAndShownBack()
        Dim ms As New MemoryStream
        Using bmp As New Bitmap(80, 40)
            bmp.Save(ms, Imaging.ImageFormat.Png)
        End Using
        Dim web As New WebClient
        Assert.Equal("saved t1", System.Text.Encoding.UTF8.GetString(web.UploadData(Site & "?do=upload&id=t1", ms.ToArray())))
        ' The path climbs four directories from the test output folder into the example's data
        ' folder, so it depends on the build output depth; if that changes, FromFile throws
        ' FileNotFoundException.
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../001_CrmIxlavelDataAccess/example/data/images/")
        Using full As Image = Image.FromFile(folder & "t1.jpg"), small As Image = Image.FromFile(folder & "small/t1.jpg")
            Assert.Equal(New Size(80, 40), full.Size)
            ' The small copy halves each side: 80x40 becomes 40x20.
            Assert.Equal(New Size(40, 20), small.Size)
        End Using
        ' fs=1 selects the small copy, so the widths match the files checked above: 80 for the
        ' full copy and 40 for the small one.
        Using full As Image = Image.FromStream(New MemoryStream(web.DownloadData(Site & "?do=show&id=t1"))),
              small As Image = Image.FromStream(New MemoryStream(web.DownloadData(Site & "?do=show&id=t1&fs=1")))
            Assert.Equal(80, full.Width)
            Assert.Equal(40, small.Width)
        End Using
    End Sub

    ''' <summary>
    ''' mTrim drops spaces and the single quote (" a'b " gives "ab"), while mTrim1 keeps the quote.
    ''' DBNull and Nothing give "" instead of throwing. mDate formats in the current culture, so the
    ''' expected value is built with ToShortDateString.
    ''' </summary>
    <Fact> Public Sub DisplayFormatting()
        Assert.Equal("ab", mString.mTrim(" a'b "))
        Assert.Equal("a'b", mString.mTrim1(" a'b "))
        Assert.Equal("", mString.mTrim(DBNull.Value))
        Assert.Equal("5%", mString.mPercent(5))
        Assert.Equal(New Date(2020, 1, 2).ToShortDateString(), mString.mDate("2020-01-02"))
        Assert.Equal("", mString.mDate("no date"))
        Assert.Equal("<a href='mailto:a@b.cn'>a@b.cn</a>", mString.mEmail("a@b.cn"))
        Assert.Equal("", mString.mEmail(Nothing))
        Assert.Equal("<a href='http://x.cn' target='_blank'>http://x.cn</a>", mString.mHref("http://x.cn"))
        ' An ampersand is written as &amp; both in the href and in the visible text.
        Assert.Equal("<a href='http://x.cn/?a=1&amp;b=2' target='_blank'>http://x.cn/?a=1&amp;b=2</a>", mString.mHref("http://x.cn/?a=1&b=2"))
        Assert.Equal("<a href='mailto:a&amp;b@x.cn'>a&amp;b@x.cn</a>", mString.mEmail("a&b@x.cn"))
        ' mCheck accepts a number or a string: 1 gives one caption and "0" the other. mIntview
        ' shows zero as an empty string.
        Assert.Equal("是", mString.mCheck(1))
        Assert.Equal("否", mString.mCheck("0"))
        Assert.Equal("", mString.mIntview("0"))
        Assert.Equal("12", mString.mIntview("12"))
        ' mLoc pads each part to two digits: 3 and 12 give "03,12".
        Assert.Equal("03,12", mString.mLoc(3, 12))
        ' mCode first trims and strips the quote (" ab'c" becomes "abc"). It then hashes the
        ' UTF-16 bytes with SHA-1 and writes them as uppercase hex after 0x. The expected value is
        ' computed the same way.
        Assert.Equal("0x" & String.Concat(System.Security.Cryptography.SHA1.Create().ComputeHash(System.Text.Encoding.Unicode.GetBytes("abc")).Select(Function(b) b.ToString("X2"))), mString.mCode(" ab'c"))
    End Sub

    <Fact> Public Sub InputChecks()
        ' mInt returns a Decimal and falls back to 0 for text that does not parse.
        Assert.Equal(12.5D, mString.mInt("12.5"))
        Assert.Equal(0D, mString.mInt("x"))
        Assert.True(mString.mCheckInt("12"))
        Assert.False(mString.mCheckInt("1x"))
        Assert.True(mString.mCheckDouble("1.5"))
        Assert.False(mString.mCheckDouble("1.5.1"))
        Assert.True(mString.mCheckDate("2020-02-28"))
        ' February 30 is rejected while February 28 passes, so mCheckDate checks the calendar and
        ' not just the pattern.
        Assert.False(mString.mCheckDate("2020-02-30"))
        Dim email As String = "Li <li.na@ex-ample.com>"
        ' The argument is passed ByRef: on success a "Name <address>" string is replaced by the
        ' bare address, which the next assertion checks.
        Assert.True(mString2.misVaildateEmail(email))
        Assert.Equal("li.na@ex-ample.com", email)
        Assert.False(mString2.misVaildateEmail("no mail here"))
        ' mGetEmail skips words that are not addresses and joins the rest with commas and no
        ' spaces.
        Assert.Equal("a@b.com,c.d@e.org", mString2.mGetEmail("to a@b.com, x, c.d@e.org"))
    End Sub

    <Fact> Public Sub CommaListsKeepEachItemOnce()
        Dim s As String = "a,b"
        ' mMerge changes s in place and appends only the items that are not already present,
        ' keeping the existing order: "a,b" merged with "b,c,a,d" gives "a,b,c,d". Starting from
        ' "" leaves no leading comma.
        mString.mMerge(s, "b,c,a,d")
        Assert.Equal("a,b,c,d", s)
        s = ""
        mString.mMerge(s, "x")
        Assert.Equal("x", s)
        ' mInsert also removes duplicates from the first list ("a,a,b" becomes "a,b") before
        ' appending the new items. An empty second list returns the first list unchanged.
        Assert.Equal("a,b,c", mString2.mInsert("a,a,b", "b,c"))
        Assert.Equal("a", mString2.mInsert("a", ""))
        ' mReRange drops empty items along with leading and trailing commas.
        Assert.Equal("a,b", mString2.mReRange(",a,,b,"))
    End Sub

    <Fact> Public Sub HtmlAndText()
        Dim html As String = "<img src=""pic/a.jpg""><img src='/b.png'><img src=""http://o.cn/c.gif"">"
        ' mGetImgSrc collects each src value whether it is double-quoted, single-quoted or
        ' absolute.
        Assert.Equal("pic/a.jpg,/b.png,http://o.cn/c.gif", mString2.mGetImgSrc(html))
        Dim h1 As String = html, h2 As String = html
        mString.mFilterImg(h1)
        mString2.mFilterImg(h2)
        ' Both filters must give the same output. Relative sources, with or without a leading
        ' slash, get the site host prepended; absolute URLs are left alone.
        Dim expected As String = "<img src=""http://www.site.example/pic/a.jpg""><img src='http://www.site.example/b.png'><img src=""http://o.cn/c.gif"">"
        Assert.Equal(expected, h1)
        Assert.Equal(expected, h2)
        ' Style blocks are removed with their content, along with tags, spaces and &nbsp;, and the
        ' remaining text is wrapped in tildes.
        Assert.Equal("~ab~", mString2.mFilter("<style>p{}</style><p>a b</p>&nbsp;"))
        Assert.Equal("1,2", mString2.mGetMidStr("<b>1</b>x<b>2</b>", "<b>", "</b>"))
        Assert.Equal(New String() {"1", "2"}, mString2.mGetMidStrA("<b>1</b>x<b>2</b>", "<b>", "</b>"))
        ' The start marker and the text after it are removed up to, but not including, the end
        ' marker: "a[x]-b" becomes "a]-b".
        Assert.Equal("a]-b", mString2.mClearString("a[x]-b", "[", "]", ""))
        ' "|" is inserted after every second separator. Text with no separator comes back
        ' unchanged, and with a count of 1 each comma is followed by "|", even between empty
        ' items.
        Assert.Equal("a,b,|c,d", mString2.mFindString("a,b,c,d", ",", "|", 2))
        Assert.Equal("abc", mString2.mFindString("abc", ",", "|", 2))
        Assert.Equal("a,|,|b", mString2.mFindString("a,,b", ",", "|", 1))
        Dim parts() As String = mString2.mSplit("abcdefg", 3)
        ' Only the number of pieces and their rejoined text are pinned, not the size of each
        ' piece.
        Assert.True(parts.Length > 1)
        Assert.Equal("abcdefg", String.Concat(parts))
    End Sub

    Private Shared Function TempDir() As String
        ' Each call makes a folder with a new GUID name, so tests never share files. The trailing
        ' slash lets callers append file names directly.
        Dim d As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact> Public Sub ZipCreateOpenAndExtract()
        Dim d As String = TempDir()
        File.WriteAllText(d & "a.txt", "hello")
        File.WriteAllText(d & "b.txt", "world")
        ' mZip keeps one current archive: mCreateZip or mOpenZip sets it, mAddFile and mExtract
        ' act on it, and mClose must run before the file is read again or another archive is
        ' opened.
        Dim z As New mZip
        z.mCreateZip(d & "x.zip")
        ' The missing file is skipped, so the archive holds only a.txt and b.txt.
        z.mAddFile("", New String() {d & "a.txt", d & "b.txt", d & "missing.txt"})
        z.mClose()
        ' mIsZip returns the strings "True" and "False", not a Boolean.
        Assert.Equal("True", z.mIsZip(d & "x.zip"))
        Assert.Equal("False", z.mIsZip(d & "a.txt"))

        Dim errmsg As String = ""
        ' errmsg is passed ByRef and reports failure instead of an exception; it stays "" when the
        ' archive opens.
        z.mOpenZip(errmsg, d & "x.zip")
        Assert.Equal("", errmsg)
        Dim files As New ArrayList
        z.mExtract(d & "out/", files)
        z.mClose()
        ' files receives the full path of each written file in entry order. Entries added with an
        ' empty folder land directly under out/.
        Assert.Equal(New Object() {d & "out/a.txt", d & "out/b.txt"}, files.ToArray())
        Assert.Equal("world", File.ReadAllText(d & "out/b.txt"))

        z.mOpenZip(errmsg, d & "a.txt")
        Assert.Equal("无效文件", errmsg)
    End Sub

    <Fact> Public Sub ExtractKeepsEntriesInsideTheTargetFolder()
        Dim d As String = TempDir()
        ' One entry climbs out of the target with "../", which from out/ would resolve to d &
        ' "evil.txt", the path checked below. The other is an ordinary subfolder path.
        Using a As ZipArchive = ZipFile.Open(d & "evil.zip", ZipArchiveMode.Create)
            For Each name As String In New String() {"../evil.txt", "sub/ok.txt"}
                Using w As New StreamWriter(a.CreateEntry(name).Open())
                    w.Write(name)
                End Using
            Next
        End Using
        Dim z As New mZip
        Dim errmsg As String = ""
        z.mOpenZip(errmsg, d & "evil.zip")
        Dim files As New ArrayList
        z.mExtract(d & "out/", files)
        z.mClose()
        Assert.False(File.Exists(d & "evil.txt"))
        ' The climbing entry must be neither written nor listed, while the normal entry is
        ' extracted and its sub/ folder created.
        Assert.Equal(New Object() {d & "out/sub/ok.txt"}, files.ToArray())
        Assert.True(File.Exists(d & "out/sub/ok.txt"))
    End Sub
End Class
