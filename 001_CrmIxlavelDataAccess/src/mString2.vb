Imports System.Text.RegularExpressions
Public Class mString2

    Public Shared Function mFilterImg(ByRef shtml As String) As String
        Dim mWeb As String = mGlobals.mGetConfigure("WebURL")
        Dim ImgSrcs As String, ImgSrcAry() As String
        ImgSrcs = mGetImgSrc(shtml)
        If ImgSrcs <> "" Then
            ImgSrcAry = ImgSrcs.Split(",")
            Dim strf As String, strt As String
            For Each strf In ImgSrcAry
                strt = Replace(strf, "http://" & mWeb, "", 1, -1, CompareMethod.Text)
                If Left(strf, 7) <> "http://" Then
                    If Left(strt, 1) = "/" Then
                        strt = "http://" & mWeb & strt
                    Else
                        strt = "http://" & mWeb & "/" & strt
                    End If
                    shtml = Replace(shtml, strf, strt, 1, -1, CompareMethod.Text)
                End If
            Next
        End If
    End Function


    Public Shared Function mGetImgSrc(ByRef shtml As String) As String
        Dim mStr As String
        ' Group 1 is the quoted value up to the next quote (or '>'), or an unquoted value up to
        ' whitespace or '>'. So src="a.png" gives a.png and src=b.gif alt gives b.gif.
        Dim re As New Regex("src\s*=\s*(?:[""'](?<1>[^""']*)[""'>]|(?<1>[^\s>]*))", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' With no input or no match the result stays Nothing, which VB string comparison treats as
        ' equal to "".
        If shtml = "" Then Return ""
        Dim m As Match
        m = re.Match(shtml)
        ' Values are joined in document order with commas, so a source that itself contains a
        ' comma splits into pieces for callers that split on ",".
        While m.Success
            If mStr = "" Then
                mStr = m.Groups(1).Value
            Else
                mStr = mStr & "," & m.Groups(1).Value
            End If
            m = m.NextMatch()
        End While
        Return mStr
    End Function
    Public Shared Function mGetEmail(ByRef email As String) As String
        If email = "" Then Return ""
        Dim mStr As String
        Dim re As New Regex("(?<1>\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*)", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim m As Match
        m = re.Match(email)
        While m.Success
            If m.Groups(1).Value <> "" Then
                If mStr = "" Then
                    mStr = m.Groups(1).Value
                Else
                    mStr = mStr & "," & m.Groups(1).Value
                End If
            End If
            m = m.NextMatch()
        End While
        Return mStr
    End Function
    Public Shared Function misVaildateEmail(ByRef email As String) As Boolean
        If email = "" Then Exit Function
        Dim re As New Regex("(?<1>\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*)", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim m As Match
        m = re.Match(email)
        If m.Success Then
            email = m.Groups(1).Value
            re = Nothing
            Return True
        End If
        re = Nothing
        Return False
    End Function
    ''插入 
    Public Shared Function mInsert(ByVal source As String, ByVal mValue As String) As String
        Dim da() As String, db() As String
        Dim dc() As String
        Dim mStr As String
        If mValue = "" Then Return source
        If source = "" Then Return mValue
        da = source.Split(",")
        db = mValue.Split(",")
        For Each str As String In da
            If dc Is Nothing Then
                ReDim dc(0)
                dc(0) = str
            ElseIf Array.IndexOf(dc, str) = -1 Then
                ReDim Preserve dc(dc.Length)
                dc(dc.Length - 1) = str
            End If
        Next
        For Each str As String In db
            If dc Is Nothing Then
                ReDim dc(0)
                dc(0) = str
            ElseIf Array.IndexOf(dc, str) = -1 Then
                ReDim Preserve dc(dc.Length)
                dc(dc.Length - 1) = str
            End If
        Next
        For Each strs As String In dc
            If mStr = "" Then
                mStr = strs
            Else
                mStr = mStr & "," & strs
            End If
        Next
        Return mStr
    End Function
    ''' <summary>
    ''' Drops empty items, so ",a,,b," gives "a,b"; input made only of commas gives Nothing.
    ''' </summary>
    Public Shared Function mReRange(ByVal mValue As String) As String
        Dim da() As String
        Dim mStr As String
        If mValue = "" Then Return ""
        da = mValue.Split(",")
        For Each strs As String In da
            If strs <> "" Then
                If mStr = "" Then
                    mStr = strs
                Else
                    mStr = mStr & "," & strs
                End If
            End If
        Next
        Return mStr
    End Function

    ''查找入法
    Public Shared Function mFindString(ByVal InputString As String, ByVal MatchString As String, ByVal InsertString As String, ByVal intCount As Integer) As String
        Dim m As Integer 'MatchString出现次数
        Dim c As Integer = 0
        m = 0
        While 1
            c = InputString.IndexOf(MatchString, c)
            If c = -1 Then
                Exit While
            End If
            ' c becomes the 0-based index just past the match, which equals the 1-based length of
            ' the prefix that Mid takes next.
            c = c + MatchString.Length  '偏移处理
            m = m + 1
            If m = intCount Then
                mFindString = mFindString + Mid(InputString, 1, c) + InsertString
                InputString = Right(InputString, InputString.Length - c)
                If InputString.Length < MatchString.Length Then
                    Exit While
                End If
                m = 0
                c = 0
            End If
        End While
        mFindString = mFindString + InputString
    End Function
    ''获取所有满足条件的中间字符串
    Public Shared Function mGetMidStr(ByVal InputString As String, ByVal StartString As String, ByVal EndString As String, Optional ByVal isFilter As Boolean = 1) As String
        Dim last As Integer
        Dim lngLen As Integer
        Dim mpos As Integer = 1
        Dim mitem As String

        If InputString = "" Then Return ""
        While (1)
            mpos = InStr(mpos, InputString, StartString, CompareMethod.Text)

            If mpos = 0 Then Exit While
            last = InStr(mpos + 1, InputString, EndString, CompareMethod.Text)
            If last = 0 Then Exit While
            lngLen = last - mpos
            If lngLen < 1 Then Exit While

            If Not mitem = "" Then
                mitem = mitem & "," & Mid(InputString, mpos + StartString.Length, last - mpos - StartString.Length)
            Else
                mitem = Mid(InputString, mpos + StartString.Length, last - mpos - StartString.Length)
            End If

            ' Scanning continues after the end marker, so each pair is taken once and pairs do not
            ' overlap.
            mpos = last + 1

        End While
        Return mitem
    End Function
    ''获取所有满足条件的中间字符串
    Public Shared Function mGetMidStrA(ByVal InputString As String, ByVal StartString As String, ByVal EndString As String, Optional ByVal isFilter As Boolean = 1) As String()
        Dim last As Integer
        Dim lngLen As Integer
        Dim mpos As Integer = 1
        Dim mitem() As String

        If InputString = "" Then Exit Function
        While (1)
            mpos = InStr(mpos, InputString, StartString, CompareMethod.Text)

            If mpos = 0 Then Exit While
            last = InStr(mpos + 1, InputString, EndString, CompareMethod.Text)
            If last = 0 Then Exit While
            lngLen = last - mpos
            If lngLen < 1 Then Exit While

            If mitem Is Nothing Then
                ReDim mitem(0)
            Else
                ReDim Preserve mitem(mitem.Length)
            End If
            mitem(mitem.Length - 1) = Mid(InputString, mpos + StartString.Length, last - mpos - StartString.Length)

            mpos = last + 1

        End While
        Return mitem
    End Function
    ''清除字符串
    Public Shared Function mClearString(ByVal InputString As String, ByVal StartString As String, ByVal EndString As String, ByVal ReplaceString As String) As String
        Dim last As Integer, Temstr As String
        Dim mpos As Integer = 1
        While 1
            Temstr = InputString
            mpos = InStr(mpos, InputString, StartString, CompareMethod.Text)
            If mpos = 0 Then Exit While '没有找到要查找的字符串
            last = InStr(mpos, InputString, EndString, CompareMethod.Text)
            If last = 0 Then Exit While '没有找到结尾的字符串
            ' The cut runs from the start marker up to, but not including, the end marker, and
            ' Replace then swaps every identical occurrence in the string. So "a<b>c" with "<",
            ' ">" and "" gives "a>c".
            Temstr = Mid(InputString, mpos, last - mpos)
            InputString = Replace(InputString, Temstr, ReplaceString)
            mpos = last
        End While
        Return InputString
    End Function
    Public Shared Function mFilter(ByRef mInputStr As String) As String
        If mInputStr = "" Then Return mInputStr

        ' The order matters: style blocks go first with their content, then tags become "~", then
        ' whitespace is dropped, and encoded tags are removed before other entities. "<p>Hi
        ' there</p>&nbsp;" gives "~Hithere~", and the result is also written back through
        ' mInputStr.
        mInputStr = System.Text.RegularExpressions.Regex.Replace(mInputStr, "<style(.|\n)*?</style>", "", RegexOptions.IgnoreCase)
        mInputStr = System.Text.RegularExpressions.Regex.Replace(mInputStr, "<(.|\n)*?>", "~", RegexOptions.IgnoreCase)
        mInputStr = System.Text.RegularExpressions.Regex.Replace(mInputStr, "\s", "", RegexOptions.IgnoreCase)
        mInputStr = System.Text.RegularExpressions.Regex.Replace(mInputStr, "&lt;(.|\n)*?&gt;", "", RegexOptions.IgnoreCase)
        mInputStr = System.Text.RegularExpressions.Regex.Replace(mInputStr, "&[a-zA-Z]+;", "", RegexOptions.IgnoreCase)
        '去除<的HTML标记
        Return mInputStr
    End Function
    Public Shared Function mSplit(ByRef mInputStr As String, ByVal wd As Integer) As String()
        If mInputStr = "" Then Return Nothing
        Dim len As Integer
        Dim i, j As Integer, mStr As String
        Dim mArray() As String
        len = mInputStr.Length
        i = 1
        While i <= len
            If mArray Is Nothing Then
                ReDim mArray(0)
            Else
                ReDim Preserve mArray(mArray.Length)
            End If
            j = wd
            While 1
                mStr = Mid(mInputStr, i, j)
                ' Each piece grows from wd characters until its Encoding.Default byte count
                ' exceeds 2*wd-2, or until the text runs out. For "abcdefghijkl" with wd=5 and
                ' one-byte characters, the pieces are "abcdefghi" (9 bytes > 8) and "jkl";
                ' two-byte characters stop at wd characters.
                If System.Text.Encoding.Default.GetBytes(mStr).Length > wd * 2 - 2 OrElse i + j > len Then
                    Exit While
                End If
                j = j + 1
            End While
            i = i + j
            mArray(mArray.Length - 1) = mStr
        End While

        Return mArray

    End Function

End Class
