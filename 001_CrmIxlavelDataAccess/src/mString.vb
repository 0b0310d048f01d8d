''' <summary>
''' Shared helpers that turn raw field values (Object, possibly DBNull or Nothing) into display
''' strings or yes/no checks, and that merge or rewrite comma-separated text. Most formatters go
''' through mTrim, which maps DBNull and Nothing to "" and strips single quotes, so mCode, mEmail,
''' mHref and mCheck all see that cleaned form. mEmail and mHref HTML-encode the value before
''' putting it into a single-quoted anchor. The numeric and date checks work by attempting the VB
''' conversion and catching the failure. mFilterImg gets its list of image sources from
''' mString2.mGetImgSrc and its host from the configured WebURL.
''' </summary>
Public Class mString
    ''' <summary>
    ''' Appends to mSource each mDest item that is not among mSource's original items, with a
    ''' case-sensitive match. Because sorArray is not updated, items repeated in mDest are all
    ''' appended, so "a,b" plus "b,c,c" gives "a,b,c,c". An empty mDest leaves mSource unchanged,
    ''' and an empty mSource takes mDest as it is.
    ''' </summary>
    Public Shared Sub mMerge(ByRef mSource As String, ByVal mDest As String)
        Dim DestArray() As String, sorArray() As String, str As String, i As Integer
        If mDest = "" Then Exit Sub
        If mSource = "" Then
            mSource = mDest
            Exit Sub
        End If
        sorArray = mSource.Split(",")
        DestArray = mDest.Split(",")
        For Each str In DestArray
            i = Array.IndexOf(sorArray, str)
            If i = -1 Then
                mSource = mSource & "," & str
            ElseIf sorArray(i) <> str Then
                mSource = mSource & "," & str
            End If

        Next
        sorArray = Nothing
        DestArray = Nothing
    End Sub
    Public Shared Function mFilterImg(ByRef shtml As String) As String
        Dim mWeb As String = mGlobals.mGetConfigure("WebURL")
        Dim ImgSrcs As String, ImgSrcAry() As String
        ImgSrcs = mString2.mGetImgSrc(shtml)
        If ImgSrcs <> "" Then
            ImgSrcAry = ImgSrcs.Split(",")
            Dim strf As String, strt As String
            For Each strf In ImgSrcAry
                If Left(strf, 7) <> "http://" Then
                    strt = Replace(strf, "http://" & mWeb, "", 1, -1, CompareMethod.Text)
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
    ''' <summary>
    ''' Pads row and column to two digits and joins them with a comma, so (3, 12) gives "03,12".
    ''' </summary>
    Public Shared Function mLoc(ByVal row As Integer, ByVal col As Integer) As String
        mLoc = ""
        If row > 9 Then
            mLoc = row.ToString
        Else
            mLoc = "0" & row.ToString
        End If
        mLoc = mLoc & ","

        If col > 9 Then
            mLoc = mLoc & col.ToString
        Else
            mLoc = mLoc & "0" & col.ToString
        End If
    End Function

    ''获取字符串，不过滤空格
    Public Shared Function mTrim1(ByVal mvalue As Object) As String
        If IsDBNull(mvalue) Or mvalue Is Nothing Then
            mTrim1 = ""
        Else
            mTrim1 = mvalue.ToString.Trim
        End If

    End Function
    ''获取字符串，并过滤空格和单引号
    Public Shared Function mTrim(ByVal mvalue As Object) As String
        If IsDBNull(mvalue) Or mvalue Is Nothing Then
            mTrim = ""
        Else
            ' Removes every single quote after trimming, so " it's " becomes "its".
            mTrim = Replace(mvalue.ToString.Trim, "'", "")
        End If
    End Function
    ''获取百分号
    Public Shared Function mPercent(ByVal mvalue As Object) As String
        If IsDBNull(mvalue) Or mvalue Is Nothing Then
            mPercent = ""
        Else
            mPercent = mvalue.ToString.Trim & "%"
        End If
    End Function
    ''将日期格式化
    Public Shared Function mDate(ByVal mvalue As Object) As String
        Try
            If IsDBNull(mvalue) Or mvalue Is Nothing Then
                mDate = ""
            Else
                ' The parsed date is formatted in the current culture's short form; a result of
                ' "1900-1-1" counts as no date, and text that will not parse also gives "".
                mDate = CDate(mvalue.ToString.Trim).ToShortDateString()
                If mDate = "1900-1-1" Then
                    mDate = ""
                End If
            End If
        Catch ex As Exception
            mDate = ""
        End Try

    End Function

    ''获取字符串的SHA1编码
    Public Shared Function mCode(ByVal mvalue As Object) As String
        Dim mBytes() As Byte
        Dim i As Integer
        Dim mSha As System.Security.Cryptography.SHA1
        Dim mStr As String
        Try
            mBytes = Nothing
            mSha = System.Security.Cryptography.SHA1.Create()
            mStr = mTrim(mvalue)
            ' Hashes the UTF-16 bytes of the mTrim form, so Nothing, DBNull and "" all hash the
            ' empty string. The result is "0x" followed by 40 uppercase hex digits, 42 characters
            ' in all.
            mBytes = mSha.ComputeHash(System.Text.Encoding.Unicode.GetBytes(mStr))
            mStr = "0x"
            For i = 0 To mBytes.Length - 1
                mStr = mStr & mBytes(i).ToString("X2")
            Next
            mCode = mStr
        Catch ex As Exception
            mCode = ""
        End Try
    End Function

    ''将字符串加邮件链接
    Public Shared Function mEmail(ByVal mvalue As Object) As String
        ' The anchor's attribute is single-quoted, and mTrim has already removed single quotes
        ' before the HTML encoding.
        mvalue = System.Net.WebUtility.HtmlEncode(mTrim(mvalue))
        If mvalue <> "" Then
            mEmail = "<a href='mailto:" & mvalue & "'>" & mvalue & "</a>"
        Else
            mEmail = ""
        End If
    End Function

    ''将字符串加条超链(只链接http、https、ftp、mailto和相对地址,其他只显示文字)
    Public Shared Function mHref(ByVal mvalue As Object) As String
        mvalue = System.Net.WebUtility.HtmlEncode(mTrim(mvalue))
        If mvalue <> "" Then
            ' A link is made only for values that start with http:, https:, ftp: or mailto:, or
            ' that have no colon before the first /, ? or # (relative paths). Something like
            ' "tel:123" is returned as plain encoded text.
            If System.Text.RegularExpressions.Regex.IsMatch(mvalue, "^((https?|ftp|mailto):|[^:/?#]*([/?#]|$))", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                mHref = "<a href='" & mvalue & "' target='_blank'>" & mvalue & "</a>"
            Else
                mHref = mvalue
            End If
        Else
            mHref = ""
        End If
    End Function
    ''将1转换为是，0转换为否
    Public Shared Function mCheck(ByVal mvalue As Object) As String
        mvalue = mTrim(mvalue)
        ' Only the exact trimmed text "1" maps to 是; anything else, including empty, maps to 否.
        If mvalue = "1" Then
            mCheck = "是"
        Else
            mCheck = "否"
        End If
    End Function
    ''将为0的数据转换为空值
    Public Shared Function mIntview(ByVal mvalue As Object) As String
        ' Zero, and any input that mInt cannot convert (which mInt turns into 0), are shown as an
        ' empty string.
        mvalue = mInt(mvalue)
        If mvalue = "0" Then
            mIntview = ""
        Else
            mIntview = mvalue
        End If
    End Function

    ''获取整数
    Public Shared Function mInt(ByVal mvalue As Object) As Decimal
        Dim mdeci As Decimal
        Try
            ' Returns the full Decimal without rounding, so "2.5" gives 2.5; anything CDec rejects
            ' gives 0.
            mdeci = CDec(mvalue)
        Catch ex As Exception
            mdeci = 0
        End Try
        Return mdeci
    End Function
    ''判断是否为整数
    Public Shared Function mCheckInt(ByVal mvalue As Object) As Boolean
        mCheckInt = True
        Try
            ' CInt rounds instead of rejecting fractions, so "2.5" counts as an integer, while
            ' values outside the Integer range fail the check.
            Dim mnum As Integer = CInt(mvalue)
        Catch ex As Exception
            mCheckInt = False
        End Try
    End Function
    ''判断是否为小数
    Public Shared Function mCheckDouble(ByVal mvalue As Object) As Boolean
        mCheckDouble = True
        Try
            Dim mnum As Double = CDbl(mvalue)
        Catch ex As Exception
            mCheckDouble = False
        End Try
    End Function

    ''判断是否为日期

    Public Shared Function mCheckDate(ByVal mvalue As Object) As Boolean
        mCheckDate = True
        Try
            Dim mdt As DateTime = CDate(mvalue)
        Catch ex As Exception
            mCheckDate = False
        End Try
    End Function
End Class
