Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Helpers for XML files: string arrays stored as Base64, named items with attribute lists, and
''' DataSet persistence beside the application.
''' </summary>
Public Class mXml
    Public Structure mXmlData
        Dim mName As String
        Dim mValue As String
    End Structure
    ''' <summary>
    ''' One element: its name, plus its attributes as name/value pairs.
    ''' </summary>
    Public Structure mXmlItem
        Dim mItemName As String
        Dim mitemArray() As mXmlData
    End Structure
    ''' <summary>
    ''' Writes each string as its UTF-16 bytes, Base64-encoded, in its own element; ReadXml reverses
    ''' this.
    ''' </summary>
    Public Shared Sub CreateOutput _
     (ByVal theArray() As String, ByVal filename As String)

        ' set up XmlTextWriter object
        Dim w As New XmlTextWriter(filename, System.Text.Encoding.Default)
        ' set indentation format
        w.Formatting = Formatting.Indented

        ' write header
        w.WriteStartDocument()
        w.WriteComment("Array to Base64 XML")
        w.WriteStartElement("array")
        w.WriteAttributeString _
         ("xmlns", "x", "http://www.w3.org/2000/xmlns/", "sample:msdn-mag")

        ' loop through string array
        Dim s As String
        ' The byte count is s.Length*2 because UTF-16 uses two bytes per char, so "ab" writes 4
        ' bytes.
        For Each s In theArray
            ' write elements
            w.WriteStartElement("x", "element", "")
            ' write Unicode bytes as Base64
            w.WriteBase64 _
             (System.Text.Encoding.Unicode.GetBytes(s), _
               0, s.Length * 2)
            w.WriteEndElement()
        Next

        ' write footer and close
        w.WriteEndDocument()
        w.Close()
    End Sub

    ''' <summary>
    ''' Every node whose local name is "element" becomes one string, in document order. Returns
    ''' Nothing if there are none.
    ''' </summary>
    Public Shared Function ReadXml _
     (ByVal filename As String) As String()

        Dim a As String()

        ' read XML from file
        Dim r As New XmlTextReader(filename)
        ' With no resolver set, external references in the file are not fetched.
        r.XmlResolver = Nothing

        ' loop through XML document
        While r.Read()
            If r.LocalName = "element" Then

                Dim byteStr(1000) As Byte
                Dim str As String
                Dim i As Integer

                ' read element bytes into array, 1000 at a time
                Dim bytes As New System.IO.MemoryStream
                Do
                    ' ReadBase64 returns the number of decoded bytes, and 0 at the end of the
                    ' element's content, which ends the loop.
                    i = r.ReadBase64(byteStr, 0, 1000)
                    bytes.Write(byteStr, 0, i)
                Loop While i > 0
                str = System.Text.Encoding.Unicode.GetString(bytes.ToArray)

                ' add string to array
                If a Is Nothing Then
                    ReDim a(0)
                Else
                    ' Grows the array by one slot per element: with length 2, a(a.Length) makes
                    ' indices 0..2.
                    ReDim Preserve _
                     a(a.Length)
                End If
                a(a.Length - 1) = str

            End If
        End While

        r.Close()
        Return a

    End Function
    ''' <summary>
    ''' Builds an element named mItemName with one attribute per mXmlData entry, in array order. doc
    ''' must be the document the element will be appended to.
    ''' </summary>
    Private Function mCreateItem(ByVal doc As XmlDocument, ByVal s As mXmlItem) As XmlElement
        Dim dom As Xml.XmlElement
        Dim dItem As mXmlData
        Dim attr As Xml.XmlAttribute
        dom = doc.CreateElement(s.mItemName)
        For Each dItem In s.mitemArray
            attr = doc.CreateAttribute(dItem.mName)
            attr.Value = dItem.mValue
            dom.Attributes.Append(attr)
        Next
        Return dom
    End Function
    ''' <summary>
    ''' Writes "&lt;DataType&gt;.xml" under the current directory. The root element carries a name
    ''' attribute, and there is one child element per item.
    ''' </summary>
    Public Sub mCreateXml(ByVal DataType As String, ByVal InitXml As mXmlItem())
        '设置XMLTEXTWRITER
        Dim writer As New XmlTextWriter(DataType & ".xml", Nothing)
        writer.Formatting = Formatting.Indented
        Dim doc As Xml.XmlDocument
        Dim dom As Xml.XmlElement
        Dim dItem As mXmlItem
        doc = New Xml.XmlDocument()
        Dim sTR As String
        sTR = "<root name=""" & DataType & """  ></root>"
        doc.LoadXml(sTR)

        For Each dItem In InitXml
            dom = mCreateItem(doc, dItem)
            doc.DocumentElement.AppendChild(dom)
        Next
        doc.Save(writer)
        writer.Close()
    End Sub
    ''' <summary>
    ''' Loads the same file name that mCreateXml writes, but returns only root children named
    ''' relatedLists, each with its attributes in document order.
    ''' </summary>
    Public Function mReadXml(ByVal DataType As String) As mXmlItem()
        Dim doc As New System.Xml.XmlDocument

        doc.Load(DataType & ".xml")
        Dim rootNode As System.Xml.XmlNode
        rootNode = doc.DocumentElement
        Dim list1 As System.Xml.XmlNodeList = rootNode.SelectNodes("/root/relatedLists")
        ' With no matches, Count-1 is -1, giving an empty array rather than Nothing.
        Dim mItems(list1.Count - 1) As mXmlItem
        For i As Integer = 0 To list1.Count - 1
            mItems(i).mItemName = list1(i).Name
            ReDim mItems(i).mitemArray(list1(i).Attributes.Count - 1)
            For j As Integer = 0 To list1(i).Attributes.Count - 1
                mItems(i).mitemArray(j).mName = list1(i).Attributes(j).Name
                mItems(i).mitemArray(j).mValue = list1(i).Attributes(j).Value
            Next
        Next
        Return mItems
    End Function

    ''' <summary>
    ''' Saves the DataSet as UTF-16 XML to "&lt;TableName&gt;.xml" in the VB6.GetPath folder,
    ''' replacing any existing file. Does nothing when Ds is Nothing.
    ''' </summary>
    Public Shared Sub WriteXmlToFile(ByVal Ds As DataSet, ByVal TableName As String)
        If Not Ds Is Nothing Then
            Dim filename As String = VB6.GetPath & "\" & TableName & ".xml"
            Dim fs As New System.IO.FileStream(filename, System.IO.FileMode.Create)
            Dim writer As New XmlTextWriter(fs, System.Text.Encoding.Unicode)
            Ds.WriteXml(writer)
            writer.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loads "&lt;TableName&gt;.xml" from the VB6.GetPath folder into a DataSet named TableName.
    ''' Returns Nothing on any failure, such as a missing or malformed file.
    ''' </summary>
    Public Shared Function ReadXmlToDataSet(ByVal TableName As String) As DataSet
        Dim filename As String = VB6.GetPath & "\" & TableName & ".xml"
        Dim fs As System.IO.FileStream
        Try
            Dim reader As XmlTextReader
            Dim newDs As New DataSet(TableName)
            fs = New System.IO.FileStream(filename, System.IO.FileMode.Open)
            reader = New XmlTextReader(fs)
            reader.XmlResolver = Nothing
            newDs.ReadXml(reader)
            reader.Close()
            Return newDs
        Catch ex As Exception
            ' On failure the stream is still open, so it is closed here.
            If Not fs Is Nothing Then fs.Close()
            Return Nothing
        End Try
    End Function

End Class
