' Loads XML documents from a file path or URL, appends text elements, and cuts tag contents out of
' raw XML strings. XmlGetDoc picks a loader by prefix, and each loader returns Nothing on any load
' failure, so callers must check the result.
Imports System.Xml
Imports System.IO
Module ModXml
    Function XmlGetDoc(PathOrUrl As String) As XmlDocument
        Dim Doc As New XmlDocument
        ' The prefix test is case-sensitive, and "https" addresses also match it.
        If PathOrUrl.StartsWith("http") Then
            Doc = XmlGetDocFromRemote(PathOrUrl)
        Else
            Doc = XmlGetDocFromLocal(PathOrUrl)
        End If
        Return Doc
    End Function
    Private Function XmlGetDocFromLocal(File As String) As XmlDocument
        Dim Doc As New XmlDocument
        Try : Doc.Load(File)
        Catch ex As Exception
            Doc = Nothing
        End Try
        Return Doc
    End Function
    Private Function XmlGetDocFromRemote(Url As String) As XmlDocument
        Dim Doc As New XmlDocument
        Try : Doc.Load(Url)
        Catch ex As Exception
            Doc = Nothing
        End Try
        Return Doc
    End Function
    ''' <summary>
    ''' Returns the new element so further children can be appended under it.
    ''' </summary>
    Function XmlNodeAppend(Doc As XmlDocument, ParentNode As XmlNode, Tag As String, Value As String) As XmlNode
        Dim Node As XmlNode = ParentNode.AppendChild(Doc.CreateElement(Tag))
        Node.InnerText = Value
        Return Node
    End Function
    ''' <summary>
    ''' Returns the text between StartTag and its end tag and cuts Arg past that end tag, so
    ''' repeated calls step through a string that begins with StartTag.
    ''' </summary>
    Public Function XmlUpToTag(StartTag As String, ByRef Arg As String) As String
        Dim Value As String, EndTag As String, StartPos As Integer, EndPos As Integer
        ' "<a" and "<a>" both become "</a>".
        EndTag = StartTag.Replace("<", "</")
        If Not EndTag.EndsWith(">") Then EndTag = EndTag.Trim & ">"
        EndPos = Arg.IndexOf(EndTag)
        If EndPos = -1 Then Throw New FormatException("End tag " & EndTag & " not found.")
        StartPos = StartTag.Length
        ' A StartTag without ">" may carry attributes, so content starts after the first ">" in
        ' Arg.
        If Not StartTag.EndsWith(">") Then StartPos = Arg.IndexOf(">") + 1
        ' With StartTag "<a>" and Arg "<a>x</a>rest", EndPos is 4 and StartPos is 3, so Value is
        ' "x" and Arg becomes "rest".
        Value = Arg.Substring(StartPos, EndPos - StartPos)
        Arg = Arg.Substring(EndPos + EndTag.Length)
        Return Value
    End Function
End Module
