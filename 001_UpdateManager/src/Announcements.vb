' Announcements are shown in a browser control, either by navigating straight to an http address
' or by building HTML from an XML announcement file. UpdateAnnouncements loads that XML through
' XmlGetDoc and keeps only rows whose tilde-delimited ProgIds and Orgcodes lists match. It then
' puts the matching rows as list items into a template read over FTP, and falls back to the FTP
' host page when nothing usable is found. HoldFileOrUrl is shared state: it is set only on the
' http path and read by Load and the group-box click.
Imports System.Windows.Forms

Public Class Announcements
    ''' <summary>
    ''' Stays empty until UpdateAnnouncements receives an http address, so Load shows the
    ''' placeholder and a click rebuilds from the default XML.
    ''' </summary>
    Private HoldFileOrUrl As String = String.Empty

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf Announcements_Load
    End Sub

    Public Property Url As String
        Get
            Return HoldFileOrUrl
        End Get
        Set(value As String)
            HoldFileOrUrl = value
        End Set
    End Property

    ''' <summary>
    ''' The signature fits a browser NavigateError event, but here it is also called directly with
    ''' empty arguments; it replaces the page with a centred placeholder message.
    ''' </summary>
    Private Sub axBrowser_NavigateError(pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
        WebBroAnnouncement.DocumentText = "<div style='font-name: arial; 
  Font-Size:  40px;
  Text-align: center;
  border: 0; 
  width: 100%; 
  margin: 0 0 0 0; 
  padding: 0 0 0 0;
  color: #3EC5D5;'>	
No announcements at this time<br>
</div>"
    End Sub

    Private Sub Announcements_Load(sender As Object, e As EventArgs)
        ' Until a page is navigated to, the pane says there are no announcements.
        If Url = "" Then axBrowser_NavigateError(Nothing, Nothing, Nothing, Nothing, False)
    End Sub

    Private Sub GbxAnnouncements_Click(sender As Object, e As EventArgs) Handles GbxAnnouncements.Click
        ' With nothing stored, the empty path makes UpdateAnnouncements build the default file
        ' path and use the current program and orgcode.
        UpdateAnnouncements(HoldFileOrUrl, ProgInfo.Id.ToString, ModInfo.Orgcode)

    End Sub

    Public Sub UpdateAnnouncements(PathOrUrl As String, ProgId As String, Orgcode As String)
        If PathOrUrl.StartsWith("http") Then
            HoldFileOrUrl = PathOrUrl
            WebBroAnnouncement.Navigate(Url)
            Exit Sub
        End If

        Dim Announcements As String = String.Empty
        Dim FtpConnectStruct As StructFtpConnectInfo = FtpConnectInfoGet(EnumFtpConnectTo.BrideRexCom)
        Dim BadAnnouncementFile As Boolean
        If PathOrUrl = "" Then
            ' The default is the FTP hostname, then "/announcements/", then SeasonAndSub and
            ' ".xml", and the filters are forced to the running program's values.
            PathOrUrl = FtpConnectStruct.Hostname & "/announcements/" & ModInfo.SeasonAndSub & ".xml"
            ProgId = ProgInfo.Id.ToString
            Orgcode = ModInfo.Orgcode
        End If
        Dim Doc As System.Xml.XmlDocument = XmlGetDoc(PathOrUrl)
        If Doc Is Nothing Then
            BadAnnouncementFile = True
        Else
            Dim Texts As New List(Of String)
            Dim BackColors As New List(Of String)
            Dim Node As System.Xml.XmlNode = Doc.SelectSingleNode("/Root/Announcements")
            For Each RowNode As System.Xml.XmlNode In Node.ChildNodes
                Dim Text As String = String.Empty
                Dim RowBackColor As String = String.Empty
                Dim ThisOrgcode As Boolean
                Dim ThisProgId As Boolean
                For Each FieldNode As System.Xml.XmlNode In RowNode.ChildNodes
                    Select Case FieldNode.Name
                        Case "ProgIds"
                            ' The lists are tilde-delimited, so ProgId "7" matches "~7~" but not
                            ' "~17~". An empty ProgId matches any row that has a ProgIds field,
                            ' and a row without one never shows.
                            If ProgId = "" Or FieldNode.InnerText.Contains("~" & ProgId & "~") Then
                                ThisProgId = True
                            End If
                        Case "Orgcodes"
                            If Orgcode = "" Or FieldNode.InnerText.Contains("~" & Orgcode & "~") Then
                                ThisOrgcode = True
                            End If
                        Case "BackColor"
                            RowBackColor = FieldNode.InnerText
                        Case "Text"
                            ' Several Text fields in one row are joined in order.
                            Text &= FieldNode.InnerText
                    End Select
                Next
                If ThisProgId And ThisOrgcode Then
                    Texts.Add(Text)
                    BackColors.Add(RowBackColor)
                End If
            Next
            If Texts.Count > 0 Then
                For Cnt As Integer = 0 To Texts.Count - 1
                    ' Each kept row becomes one list item with its own background colour and white
                    ' text; BackColors and Texts stay index-aligned because both are added
                    ' together.
                    Announcements &= "<li><p style=" & Quotes("background-color:" & BackColors(Cnt) & "; color:white") & ">" & Texts(Cnt) & "</p></li>" & vbNewLine
                Next

            Else
                BadAnnouncementFile = True
            End If
        End If
        ' An unreadable document and a file with no matching rows both end here.
        If BadAnnouncementFile Then
            WebBroAnnouncement.Navigate(FtpConnectStruct.Hostname)
        Else
            Dim TemplateHtml As String = FtpRead(EnumFtpConnectTo.BrideRexCom, "/announcements/template.html", False)
            ' The template's "*****" marker receives the list-item HTML.
            TemplateHtml = TemplateHtml.Replace("*****", Announcements)
            WebBroAnnouncement.DocumentText = TemplateHtml
            WebBroAnnouncement.Update()
        End If
    End Sub


End Class
