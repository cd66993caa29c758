' Shared helpers for a partial module ModCommon: a save-as style file dialog, file writing and
' copying, extension lookups, a line-based XML reader, a JSON exporter, and GDI+ drawing routines.
' File routines talk to the user through message boxes and retry in GoTo loops until they succeed
' or the user cancels. They share module-level state such as PathProgFiles, PathAppDataTemp and
' ExceptionFileLast. JsonExport writes through FileWriteAllText, so it gets the same retry prompt.
' FileIsUpdateable depends on ExtGet. Drawing routines draw on a caller-supplied Graphics, and
' those that create bitmaps hand them back to the caller.
Imports System.Globalization

Partial Module ModCommon
    'LISTS

    Private r As Integer

#Region "FILE"

    ''' <summary>
    ''' Configures the caller's dialog, shows it, and returns its DialogResult, so Cancel ends the
    ''' call with Cancel. The chosen name stays in Cdl.FileName. If the name as rebuilt with Ext
    ''' already exists, the dialog is shown again in three cases: the file is listed in FilesOpened,
    ''' the user declines to overwrite, or the delete fails. OK therefore means the rebuilt path
    ''' either did not exist or has just been deleted.
    ''' </summary>
    Public Function FileNew(ByRef Cdl As OpenFileDialog, PathTemp As String, Ext As EnumExt, FilesOpened As String()) As DialogResult

        'SETTINGS

        With Cdl

            ' With AutoUpgradeEnabled off, WinForms shows the older style of file dialog instead
            ' of the Vista-style one.
            .AutoUpgradeEnabled = False

            'Missing = default to filter

            If .Title = "" Then .Title = "New"

            .InitialDirectory = PathTemp
            ' Together with AddExtension, a name typed without an extension gets this one appended
            ' by the dialog.
            .DefaultExt = "." & Ext.ToString
            .Filter = FileFilter(Ext)

            ' A name that does not exist yet must be accepted, because existing names are handled
            ' by the overwrite prompt below.
            .CheckFileExists = False
            .Multiselect = False
            .AddExtension = True
            .ValidateNames = True

        End With

        'GET NEW FILE

GetNewFile:

        ' GetNewFile is where every retry lands, so the dialog reopens with the settings applied
        ' above.
        FileNew = Cdl.ShowDialog

        If FileNew = DialogResult.OK Then

            'GET FILE
            Dim InfileNew As New IO.FileInfo(Cdl.FileName)
            ' The name is sanitised and edited first, and the path is then rebuilt with Ext forced
            ' on the end. The existence check below therefore tests this rebuilt path, not the raw
            ' dialog name.
            Dim InfileNewValid As String = FilenameRemoveInvalid(InfileNew.Name)
            Dim InfileNameinfileNew As String = FilenameEdit(InfileNewValid, True)
            Dim InfilePath As String = InfileNew.Directory.ToString & "\" & InfileNameinfileNew & "." & Ext.ToString
            ' Collapses doubled separators. For example, a drive-root directory that already ends
            ' in a backslash would give "C:\\name.ext" after the concatenation above.
            InfilePath = StringReplaceAll(InfilePath, "\\", "\")
            Dim Infile As New IO.FileInfo(InfilePath)

            'EXISTS
            If Infile.Exists Then

                'OPENED
                Dim PowerUserMwn As Boolean = False
                ' The open-file check compares the dialog's own FileName, ignoring case. Several
                ' matching entries each produce the warning, and all of them lead to the same
                ' re-prompt.
                If FilesOpened IsNot Nothing Then
                    For Each FileOpened As String In FilesOpened
                        If FileOpened.ToLower = Cdl.FileName.ToLower Then
                            MessageBox.Show("This file is opened.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            PowerUserMwn = True
                        End If
                    Next
                End If

                ' An opened file is never offered for overwrite; control jumps straight back to
                ' the dialog.
                If Not PowerUserMwn Then

                    If MessageBox.Show(Infile.Name & vbCrLf & vbCrLf & "WARNING: This file already exists and will be overwritten if you continue. Do you want to overwrite this file?",
                                ProgTitle(), MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                                MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        'DELETE?

DeleteFile:

                        ' If the delete fails, the user is told and the dialog is shown again so
                        ' another name can be chosen.
                        Try
                            Infile.Delete()
                        Catch ex As Exception
                            MessageBox.Show("This file cannot be overwritten.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            GoTo GetNewFile
                        End Try

                    Else
                        ' Answering No returns to the dialog instead of leaving, so the caller
                        ' never gets OK for a file that was kept.
                        GoTo GetNewFile
                    End If

                Else
                    GoTo GetNewFile
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' True only when the name's extension, as resolved by ExtGet, is qdata, ques or qpro. Any
    ''' other extension, including None, leaves the default False.
    ''' </summary>
    Public Function FileIsUpdateable(Arg As String) As Boolean
        Dim EnumAsArray As EnumExt() = {EnumExt.qdata, EnumExt.ques, EnumExt.qpro}
        Dim Infile As New IO.FileInfo(Arg)
        Dim Ext As EnumExt = ExtGet(Infile.Name)
        If Array.IndexOf(EnumAsArray, Ext) >= 0 Then FileIsUpdateable = True
    End Function

#End Region

    Public Sub FileWriteAllText(File As String, Data As String, Append As Boolean)

        ' The target path is stored in the module-level ExceptionFileLast before any attempt is
        ' made.
        ExceptionFileLast = File

TryAgain:

        Try
            ' Any exception is treated as the file being in use. OK retries the write; Cancel
            ' shows "File not saved." and returns normally, so the caller cannot tell that the
            ' data was dropped.
            My.Computer.FileSystem.WriteAllText(File, Data, Append)
        Catch ex As Exception

            If MessageBox.Show("File in use: close file and click OK.", ProgTitle(), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning,
                            MessageBoxDefaultButton.Button1) = DialogResult.Cancel Then

                MessageBox.Show("File not saved.", ProgTitle(), MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else

                GoTo TryAgain

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Both times are formatted to whole seconds with the invariant culture, so sub-second
    ''' differences are ignored. For example, 10:15:30.2 and 10:15:30.9 match, but 10:15:30.9 and
    ''' 10:15:31.1 do not.
    ''' </summary>
    Public Function FilesHaveSameLastWriteTime(File1 As IO.FileInfo, File2 As IO.FileInfo) As Boolean
        'NOTE: Is smaller than LastWriteFileTime by milliseconds.
        If File1.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo) = File2.LastWriteTime.ToString("yyyy-MM-dd HH:mm:ss", DateTimeFormatInfo.InvariantInfo) Then FilesHaveSameLastWriteTime = True
    End Function

    ''' <summary>
    ''' DirectoryInfo.Create also builds missing parent folders. The return value is the absolute
    ''' form of Arg, whether or not the folder was just created.
    ''' </summary>
    Public Function PathCreateIfDoesNotExist(Arg As String) As String
        Dim dir As New IO.DirectoryInfo(Arg)
        If Not dir.Exists Then dir.Create()
        PathCreateIfDoesNotExist = dir.FullName
    End Function

    ''' <summary>
    ''' Copies one file from PathProgFiles into PathTo. Only the file-name part of File is kept.
    ''' Nothing happens when both folders are the same or when the source is missing; neither case
    ''' is logged.
    ''' </summary>
    Public Sub ProgramFilesCopyTo(PathTo As String, File As String)

        'FILENAME

        File = FileGetName(File)

        'FILES

        Dim Infrom As New IO.FileInfo(PathProgFiles & "\" & File)
        Dim Into As New IO.FileInfo(PathTo & "\" & File)

        'SAME PATH

        If Infrom.DirectoryName = Into.DirectoryName Then Exit Sub

        'NO

        If Not Infrom.Exists Then

            'YES

        ElseIf Not Into.Exists Then

            ' The destination does not exist yet, so a plain copy without overwrite is enough
            ' here.
            Infrom.CopyTo(Into.FullName)

            LogFileWrite("ProgFilesCopy copied for first time: " & Into.Name)

            'NO

        ElseIf Infrom.CreationTime > Into.CreationTime Or
        Infrom.LastWriteTime > Into.LastWriteTime Then

            ' The destination is overwritten when the source was created or written later than it.
            ' Otherwise the bypass branch below only logs the file.
            Infrom.CopyTo(Into.FullName, True)
            LogFileWrite("ProgFilesCopy updated: " & Into.Name & " OLD: " & Into.CreationTime & " NEW: " & Infrom.LastWriteTime)

            'YES

        Else

            LogFileWrite("ProgFilesCopy bypassed: " & Into.Name)

        End If

    End Sub

    Public Function XmlBrackets(Tag As String) As String
        XmlBrackets = "<" & Tag & ">"
    End Function

    Public Function XmlNodeDetail(Level As Integer, Tag As String, Data As String) As String
        XmlNodeDetail = String.Empty
        ' Example: Level 2, Tag "Name", Data "Bob" gives the indent from StringCreate(" ", 4)
        ' followed by "<Name>Bob</Name>". Data is not escaped.
        XmlNodeDetail = XmlNodeDetail & XmlNodeIndent(Level, Tag) & Data & XmlBrackets("/" & Tag)
    End Function

    Public Function XmlNodeIndent(Level As Integer, Tag As String) As String
        XmlNodeIndent = String.Empty
        If Level > 0 Then XmlNodeIndent = StringCreate(" ", Level * 2)
        XmlNodeIndent = XmlNodeIndent & XmlBrackets(Tag)
    End Function

    Public Function XmlRead(File As String) As List(Of List(Of StructXmlNode))
        XmlRead = New List(Of List(Of StructXmlNode))
        ' The parser assumes one element per CRLF-separated line, and blank lines are dropped. A
        ' record is an opening-tag line, then leaf lines, then a closing-tag line.
        Dim Lines As String() = My.Computer.FileSystem.ReadAllText(File).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        If Lines IsNot Nothing Then
            Dim RootNodes As New List(Of StructXmlNode)
            For Each Row As String In Lines
                Row = Row.Trim
                Select Case True
                    ' Header, <Root> and </Root> lines are skipped. This case must come before the
                    ' "</" case, or </Root> would add the last record a second time.
                    Case Row.StartsWith("<?"), Row = "<Root>", Row = "</Root>" 'XmlHeader
                    Case Row.StartsWith("</")
                        ' A closing line adds the current list as one finished record.
                        XmlRead.Add(RootNodes)
                    Case Row.Contains("</")
                        ' Keeps the part before the closing tag. For example, "<Name>Bob</Name>"
                        ' becomes "<Name>Bob"; BracketsDelete then gives the value Bob, and
                        ' Node.Tag has its angle brackets stripped to Name.
                        Row = Row.Substring(0, Row.IndexOf("</"))
                        Dim Node As New StructXmlNode
                        Node.Value = BracketsDelete("<>", Row, Node.Tag, 0, -1, False)
                        Node.Tag = Node.Tag.Replace("<", String.Empty).Replace(">", String.Empty)
                        RootNodes.Add(Node)
                    Case Else
                        ' Any other line opens a record. A fresh list is created so that records
                        ' already added are not changed by later leaves.
                        RootNodes = New List(Of StructXmlNode)
                End Select
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the value of the first node whose tag matches exactly, case-sensitively. An empty
    ''' list or no match gives an empty string.
    ''' </summary>
    Public Function XmlGet(Nodes As List(Of StructXmlNode), Tag As String) As String
        XmlGet = String.Empty
        If Nodes.Count > 0 Then
            For Each Node In Nodes
                If Node.Tag = Tag Then
                    XmlGet = Node.Value
                    Exit Function
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Builds the JSON text line by line: an object whose keys are the table names, each holding an
    ''' array of record objects made of string fields. The file is written beside OriginalFile with
    ''' a .json extension and overwritten. QuestionCount counts records across all tables.
    ''' </summary>
    Public Sub JsonExport(OriginalFile As String, JsonTables As List(Of StructJsonTable))

        Dim JsonLines As New List(Of String)
        JsonLines.Add("{")

        'TABLES

        Dim QuestionCount As Integer

        For Each Table In JsonTables

            ' Count > 1 means a table has already been written after "{", so its closing "]" gets
            ' a comma before the next key.
            If JsonLines.Count > 1 Then JsonLines(JsonLines.Count - 1) &= ","
            JsonLines.Add("   " & Quotes(Table.Name) & ": [")
            ' Record lines are preceded by a blank line, and a blank line is also put between
            ' records.
            JsonLines.Add("")

            'RECORDS

            Dim TableJsonList As New List(Of String)

            For Each Record In Table.Records

                ' Before a second or later record, the previous record's "}" gets its comma.
                If TableJsonList.Count > 0 Then
                    TableJsonList(TableJsonList.Count - 1) &= ","
                    TableJsonList.Add("")
                End If

                TableJsonList.Add("      {")

                'FIELDS

                Dim RecordList As New List(Of String)

                For Each Field In Record.Fields

                    If RecordList.Count > 0 Then
                        RecordList(RecordList.Count - 1) &= ","
                    End If

                    ' Backslashes, double quotes and line breaks are escaped so a value stays inside
                    ' its JSON string, e.g. say "hi" becomes say \"hi\".
                    Dim Value As String = Field.Value.Replace("\", "\\").Replace("""", "\""")
                    ' Control characters become JSON escapes. For example, a CRLF line break
                    ' becomes the four characters \r\n.
                    Value = Value.Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")

                    ' Field keys are written as they are, without the escaping applied to values.
                    RecordList.Add("         """ & Field.Key & """:""" & Value & """")

                Next

                TableJsonList.AddRange(RecordList)
                TableJsonList.Add("      }")

                QuestionCount += 1

            Next

            JsonLines.AddRange(TableJsonList)
            JsonLines.Add("   ]")

        Next

        JsonLines.Add("}")

        Dim Infile As New IO.FileInfo(OriginalFile)
        Dim Filename As String = FilenameEdit(Infile.Name, True)
        Dim Into As String = Infile.DirectoryName & "\" & Filename & ".json"

        ' The write goes through FileWriteAllText, so a locked file prompts the user to retry or
        ' cancel.
        FileWriteAllText(Into, Join(JsonLines.ToArray, vbCrLf), False)

        MessageBox.Show(QuestionCount.ToString & " questions exported to:" & vbCrLf & vbCrLf &
                   Into, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Removes only the files directly inside PathAppDataTemp; subfolders are left alone.
    ''' </summary>
    Public Sub TempFilesDelete()

        'DELETE EACH FILE IN TEMP

        Dim TempInfo As New IO.DirectoryInfo(PathAppDataTemp)

        For Each Infile In TempInfo.GetFiles

            Try
                ' A file that cannot be deleted is skipped silently, so the remaining files are
                ' still attempted.
                Infile.Delete()
            Catch ex As Exception

            End Try

        Next

    End Sub

    Public Function FileIsRunning(Arg As String) As Boolean

        'RUNNING FILE

        Dim Processes As Process() = Process.GetProcesses

        For Each Proc As Process In Processes

            ' Process.ProcessName has no ".exe" suffix, so Arg must be the bare name. The
            ' comparison ignores case.
            If Proc.ProcessName.ToLower = Arg.ToLower Then
                FileIsRunning = True
                Exit For
            End If

        Next

    End Function

    Public Function ExtGet(Arg As String) As EnumExt
        ExtGet = EnumExt.None
        For Each ExtValue As EnumExt In [Enum].GetValues(GetType(EnumExt))
            ' The first test lower-cases only the enum name, so "qpro" or ".qpro" match qpro. The
            ' second test accepts a full name such as "a.qpro" with case-sensitive matching. The
            ' first match in enum order wins; otherwise the result is None.
            If ExtValue.ToString.ToLower = Arg.TrimStart("."c) Or
            Arg.EndsWith("." & ExtValue.ToString) Then
                ExtGet = ExtValue
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Gives the text used for each extension, for example in the dialog filter built by
    ''' FileFilter. Values not listed fall to "Other".
    ''' </summary>
    Public Function ExtDescrip(Ext As EnumExt) As String

        ExtDescrip = String.Empty

        Select Case Ext
            Case EnumExt.datadb : ExtDescrip = "Data Files"
            Case EnumExt.qdata : ExtDescrip = "Question Data Files"
            Case EnumExt.ques : ExtDescrip = "Supplied Questions"
            Case EnumExt.qused : ExtDescrip = "Used Competition Questions"
            Case EnumExt.qshare : ExtDescrip = "Shared Questions"
            Case EnumExt.qpro : ExtDescrip = "Qpro File"
            Case EnumExt.qofficial : ExtDescrip = "Official Question Writer File"
            Case EnumExt.qproofer : ExtDescrip = "Question Proofer File"
            Case EnumExt.qwriter : ExtDescrip = "Qwriter File"
            Case EnumExt.qx : ExtDescrip = "Qx File"
            Case EnumExt.qindex : ExtDescrip = "Qindex File"
            Case EnumExt.tused : ExtDescrip = "Used Competition Tests"
            Case EnumExt.twriter : ExtDescrip = "Tests"
            Case EnumExt.scoremaster : ExtDescrip = "Score-Master Files"
            Case EnumExt.exe : ExtDescrip = "Program Files"
            Case EnumExt.chm : ExtDescrip = "Help Files"
            Case EnumExt.wav : ExtDescrip = "Wave"
            Case EnumExt.rtf : ExtDescrip = "Rich Text Format"
            Case EnumExt.txt : ExtDescrip = "Text Files"
            Case EnumExt.csv : ExtDescrip = "CSV File"
            Case Else : ExtDescrip = "Other"
        End Select

    End Function

    ''' <summary>
    ''' Builds a key as "FileExt" followed by the extension name passed through StringCase with
    ''' EnumCase.Proper.
    ''' </summary>
    Public Function ExtImage(Ext As EnumExt) As String
        ExtImage = String.Empty
        ExtImage = "FileExt" & StringCase(Ext.ToString, EnumCase.Proper)
    End Function

    Public Function ExtWithDot(Ext As EnumExt) As String
        ExtWithDot = String.Empty
        ExtWithDot = "." & Ext.ToString
    End Function

    ''' <summary>
    ''' Unlike ExtGet, both sides are lower-cased and only a dotted suffix counts. With no match,
    ''' the function returns the enum's zero value.
    ''' </summary>
    Public Function ExtFromFile(File As String) As EnumExt
        For Each ExtValue As EnumExt In [Enum].GetValues(GetType(EnumExt))
            If File.ToLower.EndsWith("." & ExtValue.ToString.ToLower) Then
                ExtFromFile = ExtValue
                Exit For
            End If
        Next
    End Function

#Region "IMAGE"

    Public Function GraphicsInit(Width As Integer, Height As Integer, ClearColor As Color, ByRef Bmp As Bitmap) As Graphics

        GraphicsInit = Nothing

        ' If Width or Height is not positive, the result is Nothing and Bmp is not touched.
        If Width > 0 And Height > 0 Then

            ' An empty Color (the Nothing default) means "draw on the caller's Bmp as it is". Any
            ' other colour replaces Bmp with a new premultiplied 32-bit bitmap of Width x Height
            ' and clears it to that colour.
            If ClearColor <> Nothing Then
                Bmp = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppPArgb)
            End If

            ' The caller owns both the returned Graphics and Bmp and must dispose them.
            GraphicsInit = Graphics.FromImage(Bmp)

            If ClearColor <> Nothing Then
                GraphicsInit.Clear(ClearColor)
            End If

            GraphicsInit.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            GraphicsInit.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            GraphicsInit.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        End If

    End Function

    Public Sub PicClear(Pic As PictureBox)
        Dim PicGrp As Graphics = Pic.CreateGraphics
        Dim Bmp As New Bitmap(Pic.Width, Pic.Height, PicGrp)
        ' The temporary control Graphics is needed only so the bitmap gets compatible settings, so
        ' it can be disposed right away.
        PicGrp.Dispose()
        Dim Grp As Graphics = Graphics.FromImage(Bmp)
        Grp.Clear(Color.White)
        Dim OldImage As Image = Pic.Image
        Pic.Image = Bmp
        ' The old image is disposed only after the new one is assigned, so the control never shows
        ' a disposed image.
        If OldImage IsNot Nothing Then OldImage.Dispose()
        Grp.Dispose()
    End Sub

#End Region

#Region "IMAGE"

    Public Function ImageResize(image As Image, size As Size, Optional preserveAspectRatio As Boolean = True) As Image
        Try
            Dim newWidth As Integer
            Dim newHeight As Integer
            If preserveAspectRatio Then
                Dim originalWidth As Integer = image.Width
                Dim originalHeight As Integer = image.Height
                Dim percentWidth As Single = CSng(size.Width) / CSng(originalWidth)
                Dim percentHeight As Single = CSng(size.Height) / CSng(originalHeight)
                ' Uses the smaller scale factor so the image fits inside size. For example,
                ' 400x200 into 100x100 gives 0.25 and 0.5, picks 0.25, and produces 100x50.
                Dim percent As Single = IIf(percentHeight < percentWidth, percentHeight, percentWidth)
                newWidth = CInt(originalWidth * percent)
                newHeight = CInt(originalHeight * percent)
            Else
                newWidth = size.Width
                newHeight = size.Height
            End If
            Dim newImage As Image = New Bitmap(newWidth, newHeight)
            Using graphicsHandle As Graphics = Graphics.FromImage(newImage)
                graphicsHandle.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                graphicsHandle.DrawImage(image, 0, 0, newWidth, newHeight)
            End Using
            Return newImage
        Catch ex As Exception
            ' On any failure, such as a zero target size, the original image object is returned,
            ' so callers cannot assume they received a new bitmap.
            Return image
        End Try
    End Function

#End Region

#Region "GRAPHICS"

#Region "ROUNDED CORNERS"

#Region "IMAGE"

    ''' <summary>
    ''' CornerRadius is doubled because AddArc takes the size of the arc's bounding box. A value of
    ''' 10 gives a 20-pixel box, which is a 10-pixel radius. Pixels outside the rounded path keep
    ''' BackgroundColor. The texture brush tiles StartImage from the origin, so the pixels line up.
    ''' </summary>
    Public Function ImageRoundedCorners(StartImage As Image, CornerRadius As Integer, BackgroundColor As Color) As Image

        'MULTIPLY THE CIRCLE THICKNESS BY 2
        CornerRadius *= 2

        'NEW IMAGE

        ImageRoundedCorners = New Bitmap(StartImage.Width, StartImage.Height)

        'PIC

        Dim g As Graphics = Graphics.FromImage(ImageRoundedCorners)
        g.Clear(BackgroundColor)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        'COLOR

        Dim brush As Brush = New TextureBrush(StartImage)
        Dim gp As New Drawing2D.GraphicsPath

        'ROUND CORNERS

        gp.AddArc(0, 0, CornerRadius, CornerRadius, 180, 90)
        ' GraphicsPath joins consecutive arcs in one figure with straight lines, and FillPath
        ' closes the figure. Four corner arcs therefore outline the whole rounded rectangle.
        gp.AddArc(0 + ImageRoundedCorners.Width - CornerRadius, 0, CornerRadius, CornerRadius, 270, 90)
        gp.AddArc(0 + ImageRoundedCorners.Width - CornerRadius, 0 + ImageRoundedCorners.Height - CornerRadius, CornerRadius, CornerRadius, 0, 90)
        gp.AddArc(0, 0 + ImageRoundedCorners.Height - CornerRadius, CornerRadius, CornerRadius, 90, 90)

        'DRAW

        g.FillPath(brush, gp)
        gp.Dispose()
        brush.Dispose()
        g.Dispose()

    End Function

#End Region

#Region "TABLE CELLS"

    ''' <summary>
    ''' Obj is late-bound and must expose Width, Height and a settable Region. The control is
    ''' clipped to two top arcs, a middle rectangle, and two bottom arcs, each arc in a 50-pixel
    ''' box.
    ''' </summary>
    Public Sub RoundCorners(Obj As Object)

        'VARIABLES
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim diameter As Integer = 50
        Dim cornerDiameter As Integer = diameter
        ' Rounds down to a multiple of 10, e.g. 55 becomes 50; the current 50
        ' stays as it is.
        If cornerDiameter Mod 10 <> 0 Then cornerDiameter = cornerDiameter - cornerDiameter Mod 10
        ' The bottom-corner boxes sit flush with the bottom edge. The right-hand boxes are shifted
        ' one pixel right, as are the top-right arc's.
        Dim Recleft As New Rectangle(0, Obj.Height - cornerDiameter, cornerDiameter, cornerDiameter)
        Dim RecRight As New Rectangle(Obj.Width - cornerDiameter + 1, Obj.Height - cornerDiameter, cornerDiameter, cornerDiameter)

        'rounded right corners
        gp.AddArc(0, 0, cornerDiameter, cornerDiameter, 180.0F, 90.0F)
        gp.AddArc(Obj.Width - cornerDiameter + 1, 0, cornerDiameter, cornerDiameter, 270, 90)

        'rounded left corners
        gp.AddRectangle(New Rectangle(0, cornerDiameter / 2, Obj.Width, Obj.Height - cornerDiameter))
        ' Start angles of -270 and 360 are the same as 90 and 0, which are the bottom-left and
        ' bottom-right quarter-circles.
        gp.AddArc(Recleft, -270.0F, 90.0F)
        gp.AddArc(RecRight, 360.0F, 90.0F)

        Obj.Region = New Region(gp)

    End Sub

    ''' <summary>
    ''' Fills a black rounded rectangle inset by OuterMargin, then a white one shrunk by BorderSize
    ''' on every side, leaving a black ring BorderSize thick. Example: Width 200, OuterMargin 5 and
    ''' BorderSize 2 give an outer width of 190 and an inner width of 186 starting at 7.
    ''' </summary>
    Public Sub DrawRoundedRectangle(g As Graphics, Width As Integer, Height As Integer, OuterMargin As Integer, BorderSize As Integer)

        Dim gp As New Drawing2D.GraphicsPath
        Dim Rect As New Rectangle(OuterMargin, OuterMargin, Width - OuterMargin * 2, Height - OuterMargin * 2)

        'BORDER

        DrawRoundedRectangleCorners(Rect, gp)
        Using BorderBrush As New SolidBrush(Color.Black)
            g.FillPath(BorderBrush, gp)
        End Using
        gp.Dispose()

        'FILL

        Dim Margin As Integer = OuterMargin + BorderSize
        Dim RecFill As New Rectangle(Margin, Margin, Rect.Width - BorderSize * 2, Rect.Height - BorderSize * 2)
        ' A new path is needed because DrawRoundedRectangleCorners appends to the path it is
        ' given, and reusing the old one would refill the outer shape.
        gp = New Drawing2D.GraphicsPath
        DrawRoundedRectangleCorners(RecFill, gp)
        Using FillBrush As New SolidBrush(Color.White)
            g.FillPath(FillBrush, gp)
        End Using
        gp.Dispose()

    End Sub

    ''' <summary>
    ''' Every corner uses a 20 pixel box, twice the diameter, whatever the size of Rect.
    ''' </summary>
    Private Sub DrawRoundedRectangleCorners(Rect As Rectangle, ByRef Path As Drawing2D.GraphicsPath)

        'VARIABLES
        Dim diameter As Integer = 10

        'rounded right corners
        Path.AddArc(Rect.Left, Rect.Top, diameter * 2, diameter * 2, 180, 90)
        ' Rectangles narrower or shorter than 20 pixels make the corner boxes overlap.
        Path.AddArc(Rect.Right - diameter * 2, Rect.Top, diameter * 2, diameter * 2, 270, 90)
        Path.AddArc(Rect.Right - diameter * 2, Rect.Bottom - diameter * 2, diameter * 2, diameter * 2, 0, 90)
        Path.AddArc(Rect.Left, Rect.Bottom - diameter * 2, diameter * 2, diameter * 2, 90, 90)

    End Sub

#End Region

#End Region

#Region "DIAMOND"

    Public Sub DrawDiamond(g As Graphics, PenWidth As Integer, X As Integer, Y As Integer, W As Integer, H As Integer, ColorOutline As Color, Backcolor As Color)

        ' The points are the midpoints of the bounding box edges, using integer division. For
        ' example, X 0, Y 0, W 10, H 7 give (0,3), (5,0), (10,3) and (5,7).
        Dim DiamondPoints() As Drawing.Point = {New Drawing.Point(X, Y + H \ 2),
                                                New Drawing.Point(X + W \ 2, Y),
                                                 New Drawing.Point(X + W, Y + H \ 2),
                                                 New Drawing.Point(X + W \ 2, Y + H)}

        ' The interior is always filled. An outline is added on top only when ColorOutline is not
        ' the empty Color.
        If ColorOutline <> Nothing Then
            Using FillBrush As New SolidBrush(Backcolor)
                g.FillPolygon(FillBrush, DiamondPoints)
            End Using
            Using OutlinePen As New Pen(ColorOutline, PenWidth)
                g.DrawPolygon(OutlinePen, DiamondPoints)
            End Using
        Else
            Using FillBrush As New SolidBrush(Backcolor)
                g.FillPolygon(FillBrush, DiamondPoints)
            End Using
        End If

    End Sub

#End Region

#Region "SQUARE"

#Region "ROUNDED"

#Region "PIC OUTLINE"

    ''' <summary>
    ''' Draws the outline only, as four arcs and four lines clockwise from the top-left. arcTemp is
    ''' moved cumulatively: the third corner keeps the second's X, and the fourth keeps the third's
    ''' Y.
    ''' </summary>
    Public Sub DrawRectangleRounded(g As Graphics, PenWidth As Integer, MIntxaxis As Integer, MIntyaxis As Integer, MIntwidth As Integer, MIntheight As Integer, MDiameter As Integer, ColorTemp As Color)

        Dim arcBounds As New System.Drawing.RectangleF(MIntxaxis, MIntyaxis, MIntwidth, MIntheight)
        Dim arcTemp As New System.Drawing.RectangleF(arcBounds.Location, New System.Drawing.SizeF(MDiameter, MDiameter))
        Dim MPenTemp As New Pen(ColorTemp, PenWidth)

        '1st Corner
        Call g.DrawArc(MPenTemp, arcTemp, 180, 90)
        ' Straight edges start and stop half a diameter from each corner. CInt uses banker's
        ' rounding, so a diameter of 5 gives 2 and a diameter of 7 gives 4.
        Call g.DrawLine(MPenTemp, MIntxaxis + CInt(MDiameter / 2), MIntyaxis, MIntxaxis + MIntwidth - CInt(MDiameter / 2), MIntyaxis)

        '2nd Corner
        arcTemp.X = arcBounds.Right - MDiameter
        Call g.DrawArc(MPenTemp, arcTemp, 270, 90)
        Call g.DrawLine(MPenTemp, MIntxaxis + MIntwidth, MIntyaxis + CInt(MDiameter / 2), MIntxaxis + MIntwidth, MIntyaxis + MIntheight - CInt(MDiameter / 2))

        '3rd Corner
        arcTemp.Y = arcBounds.Bottom - MDiameter
        Call g.DrawArc(MPenTemp, arcTemp, 0, 90)
        Call g.DrawLine(MPenTemp, MIntxaxis + CInt(MDiameter / 2), MIntyaxis + MIntheight, MIntxaxis + MIntwidth - CInt(MDiameter / 2), MIntyaxis + MIntheight)

        '4th Corner
        arcTemp.X = arcBounds.Left
        Call g.DrawArc(MPenTemp, arcTemp, 90, 90)
        Call g.DrawLine(MPenTemp, MIntxaxis, MIntyaxis + CInt(MDiameter / 2), MIntxaxis, MIntyaxis + MIntheight - CInt(MDiameter / 2))
        MPenTemp.Dispose()

    End Sub

#End Region

    Public Sub RectangleSquareDraw(g As Graphics, Font As Font, Text As String, Rect As Rectangle, BackColor As Color, BorderColor As Color, Border As Boolean)
        ' An arc size of 1 gives practically square corners. Text is always drawn in black.
        RectangleRoundedFill(g, Font, Text, Rect, BackColor, Color.Black, 1, Border)
        If Border Then RectangleRoundedBorder(g, Rect, BorderColor, 1, True)
    End Sub

    Public Sub RectangleRoundedDraw(g As Graphics, Font As Font, Text As String, Rect As Rectangle, Arcsize As Integer, BackColor As Color, Forecolor As Color, BorderColor As Color, Border As Boolean)
        ' An Arcsize of 0 (Nothing) falls back to 10.
        If Arcsize = Nothing Then Arcsize = 10
        RectangleRoundedFill(g, Font, Text, Rect, BackColor, Forecolor, Arcsize, Border)
        ' With Border set, the border is drawn in BorderColor. Without it, the border call still
        ' runs, using BackColor with Border False.
        If Border Then BackColor = BorderColor
        RectangleRoundedBorder(g, Rect, BackColor, Arcsize, Border)
    End Sub

#End Region

#End Region

#End Region

End Module
