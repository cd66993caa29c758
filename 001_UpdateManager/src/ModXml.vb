' XML helpers load a document from a local path or an http address, append a text element, and cut
' a tagged section out of a string. Both loaders return Nothing on any load failure instead of
' throwing, so callers must test for Nothing.
Imports System.Windows.Forms
Imports System.Xml

Module ModXml

    Public Function XmlGetDoc(PathOrUrl As String) As Xml.XmlDocument
        Dim Doc As New Xml.XmlDocument
        ' Only the "http" prefix picks the remote loader; everything else is treated as a file
        ' path.
        If PathOrUrl.StartsWith("http") Then
            Doc = XmlGetDocFromRemote(PathOrUrl)
        Else
            Doc = XmlGetDocFromLocal(PathOrUrl)
        End If
        Return Doc


    End Function

    Private Function XmlGetDocFromLocal(File As String) As Xml.XmlDocument
        Dim Doc As New Xml.XmlDocument
        Try
            Doc.Load(File)
        Catch ex As Exception
            Doc = Nothing
        End Try
        Return Doc
    End Function
    Private Function XmlGetDocFromRemote(Url As String) As Xml.XmlDocument
        Dim Doc As New Xml.XmlDocument
        Try
            Doc.Load(Url)
        Catch ex As Exception
            Doc = Nothing
        End Try
        Return Doc
    End Function

    Public Function XmlNodeAppend(Doc As Xml.XmlDocument, ParentNode As Xml.XmlNode, Tag As String, Value As String) As Xml.XmlNode
        ' The new element is appended before its text is set, and it is returned so that callers
        ' can nest children under it.
        Dim Node As Xml.XmlNode = ParentNode.AppendChild(Doc.CreateElement(Tag))
        Node.InnerText = Value
        Return Node
    End Function
    Public Function XmlUpToTag(StartTag As String, ByRef Arg As String) As String 'for example, XmlUpToTag("<alpha>",Html) would find the current <alpha> tag returning the text after it and set Html to Html after this tag
        Dim EndTag As String = StartTag.Replace("<", "</")
        If Not EndTag.EndsWith(">") Then EndTag = EndTag.Trim & ">"
        Dim I As Integer = Arg.IndexOf(EndTag)
        If I = -1 Then 'end tag wasn't found, so the section runs to the end of Arg
            I = Arg.Length
            EndTag = ""
        End If
        ' For example, Arg "<a x>hi</a>rest" with StartTag "<a" gives EndTag "</a>", end index 7
        ' and start 5. It returns "hi" and leaves Arg as "rest".
        Dim StartAt As Integer = StartTag.Length
        If Not StartTag.EndsWith(">") Then StartAt = Arg.IndexOf(">") + 1
        Dim Section As String = Arg.Substring(StartAt, I - StartAt)
        Arg = Arg.Substring(I + EndTag.Length)
        Return Section
    End Function

End Module
