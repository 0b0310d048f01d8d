Imports System.Drawing
Imports System.IO
Imports System.Web
Public Class ValidateCode
    Public Shared Sub mValidateCode(ByVal VNum)
        ' Width is 18 pixels per character at a fixed height of 20, so a 4-character code gives a
        ' 72x20 bitmap.
        Dim W As Integer = Int(Len(VNum) * 18)
        Dim H As Integer = 20
        Dim T As New Font("Arial", 10, FontStyle.Bold)

        Dim SBs As SolidBrush = New Drawing.SolidBrush(Color.Red)

        '设置图片背景的线性渐变
        Dim p1 As New Point(0, 0)
        Dim p2 As New Point(120, 30)

        ' The gradient runs along the diagonal from (0,0) to (120,30), going from transparent
        ' black to opaque white; the 120x30 fill below is clipped to the bitmap's actual size.
        Dim LGB As New Drawing2D.LinearGradientBrush(p1, p2, Color.FromArgb(0, 0, 0, 0), Color.FromArgb(255, 255, 255, 255))
        Dim OBmp As New Bitmap(W, H)
        Dim G As Graphics = Graphics.FromImage(OBmp)

        G.FillRectangle(LGB, 0, 0, 120, 30)
        G.DrawString(VNum, T, SBs, New PointF(2, 4))


        Dim OMs As New MemoryStream
        OBmp.Save(OMs, Drawing.Imaging.ImageFormat.Png)

        ' Any buffered page output is cleared first, so the response body holds only the PNG
        ' bytes.
        HttpContext.Current.Response.ClearContent()
        HttpContext.Current.Response.ContentType = "image/png"

        HttpContext.Current.Response.BinaryWrite(OMs.ToArray)
        G.Dispose()
        OBmp.Dispose()
        T.Dispose()
        SBs.Dispose()
        LGB.Dispose()
        OMs.Close()
        ' Response.End stops the request here, so no code after the caller's call to mValidateCode
        ' runs.
        HttpContext.Current.Response.End()
    End Sub
    ''' <summary>
    ''' VcodeNum goes through CByte, so it must convert to 0..255; 0 gives an empty string.
    ''' </summary>
    Public Shared Function RndNum(ByVal VcodeNum) As String
        Dim S As String
        Dim i As Byte
        Dim VarChar() As String
        Dim sChar As String
        Dim NewChar As String
        Dim rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
        Dim rb(0) As Byte

        sChar = "0,1,2,3,4,5,6,7,8,9,A,B,C,D,E,F,G,H,I,J,K,L,M,N,O,P,Q,R,S,T,U,W,X,Y,Z"
        VarChar = Split(sChar, ",")
        S = ""
        For i = 1 To CByte(VcodeNum)
            rng.GetBytes(rb)
            ' One random byte is mapped into the 35-entry list by modulo; for example, byte 200
            ' gives 200 Mod 35 = 25, which is "P".
            NewChar = VarChar(rb(0) Mod VarChar.Length)
            S = S & NewChar
        Next
        Return S
    End Function

End Class
