' Stand-in for Excel's interop library (Microsoft.Office.Interop.Excel), written for this project
' so that QuestionPro's Excel import works where neither Excel nor COM is available (Mono on Linux).
' It has only the types and members that FrmQuesImport.vb and ModExcel.vb use. Instead of starting
' Excel it reads the .xlsx file itself with the Open XML SDK (DocumentFormat.OpenXml).
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports X = DocumentFormat.OpenXml.Spreadsheet

Namespace Microsoft.Office.Interop.Excel
    ''' <summary>Excel itself. Nothing is started; it only hands out its Workbooks.</summary>
    Public Class Application
        Public ReadOnly Property Workbooks As Workbooks = New Workbooks()

        ''' <summary>Closes every workbook still open, without saving, as Excel does on Quit.</summary>
        Public Sub Quit()
            Workbooks.CloseAll()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly Opened As New List(Of Workbook)

        ''' <summary>Reads the whole file at once and lets go of it. UpdateLinks and ReadOnly are
        ''' accepted as Excel takes them and have no effect: the file is only ever read.</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim Book As New Workbook(Filename)
            Opened.Add(Book)
            Return Book
        End Function

        Friend Sub CloseAll()
            For Each Book As Workbook In Opened
                Book.Close(False)
            Next
            Opened.Clear()
        End Sub
    End Class

    ''' <summary>The interface that Close is reached through in Excel's own library.</summary>
    Public Interface _Workbook
        Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
    End Interface

    Public Class Workbook
        Implements _Workbook
        Private ReadOnly Sheets As New List(Of Worksheet)

        ''' <summary>The worksheets in the order of their tabs; chart sheets are left out, as in Excel.</summary>
        Public ReadOnly Property Worksheets As IReadOnlyList(Of Worksheet)
            Get
                Return Sheets
            End Get
        End Property

        Friend Sub New(Filename As String)
            ' Shared read lets a file that is open in another program be read all the same.
            Using Stream As New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite),
                  Doc As SpreadsheetDocument = SpreadsheetDocument.Open(Stream, False)
                Dim Part As WorkbookPart = Doc.WorkbookPart
                Dim Strings As New List(Of String)
                If Part.SharedStringTablePart IsNot Nothing Then
                    For Each Item As X.SharedStringItem In Part.SharedStringTablePart.SharedStringTable.Elements(Of X.SharedStringItem)()
                        Strings.Add(TextOf(Item))
                    Next
                End If
                Dim Props As X.WorkbookProperties = Part.Workbook.WorkbookProperties
                Dim Date1904 As Boolean = Props IsNot Nothing AndAlso Props.Date1904 IsNot Nothing AndAlso Props.Date1904.Value
                Dim DateStyles As HashSet(Of UInteger) = DateStylesOf(Part)
                For Each Sheet As X.Sheet In Part.Workbook.Sheets.Elements(Of X.Sheet)()
                    Dim SheetPart As WorksheetPart = TryCast(Part.GetPartById(Sheet.Id.Value), WorksheetPart)
                    If SheetPart IsNot Nothing Then Sheets.Add(New Worksheet(SheetPart, Strings, DateStyles, Date1904))
                Next
            End Using
        End Sub

        ''' <summary>The file was let go of when it was read, so there is nothing to save or release.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing) Implements _Workbook.Close
            Sheets.Clear()
        End Sub

        ''' <summary>The text of a shared or inline string: its plain text or its runs, without phonetic hints.</summary>
        Friend Shared Function TextOf(Item As OpenXmlElement) As String
            Dim Sb As New Text.StringBuilder
            For Each T As X.Text In Item.Elements(Of X.Text)()
                Sb.Append(T.Text)
            Next
            For Each R As X.Run In Item.Elements(Of X.Run)()
                For Each T As X.Text In R.Elements(Of X.Text)()
                    Sb.Append(T.Text)
                Next
            Next
            ' _x000D_ and the like stand for characters XML can't hold; Excel shows the character.
            Return Regex.Replace(Sb.ToString, "_x([0-9A-Fa-f]{4})_", Function(M) ChrW(Convert.ToInt32(M.Groups(1).Value, 16)))
        End Function

        ''' <summary>Indexes of the cell styles whose number format shows a date or a time, for which
        ''' Excel's Value gives a Date rather than a Double.</summary>
        Private Shared Function DateStylesOf(Part As WorkbookPart) As HashSet(Of UInteger)
            Dim Result As New HashSet(Of UInteger)
            If Part.WorkbookStylesPart Is Nothing Then Return Result
            Dim Styles As X.Stylesheet = Part.WorkbookStylesPart.Stylesheet
            If Styles Is Nothing OrElse Styles.CellFormats Is Nothing Then Return Result
            Dim Custom As New Dictionary(Of UInteger, String)
            If Styles.NumberingFormats IsNot Nothing Then
                For Each F As X.NumberingFormat In Styles.NumberingFormats.Elements(Of X.NumberingFormat)()
                    If F.NumberFormatId IsNot Nothing AndAlso F.FormatCode IsNot Nothing Then Custom(F.NumberFormatId.Value) = F.FormatCode.Value
                Next
            End If
            Dim Index As UInteger = 0
            For Each F As X.CellFormat In Styles.CellFormats.Elements(Of X.CellFormat)()
                Dim Id As UInteger = If(F.NumberFormatId Is Nothing, 0UI, F.NumberFormatId.Value)
                Dim Code As String = Nothing
                If (Id >= 14 AndAlso Id <= 22) OrElse (Id >= 45 AndAlso Id <= 47) Then
                    Result.Add(Index)
                ElseIf Custom.TryGetValue(Id, Code) Then
                    ' Quoted text, [colours/locales] and escaped characters don't make a date.
                    Code = Regex.Replace(Code, """[^""]*""|\[[^\]]*\]|[\\_*].", "")
                    If Regex.IsMatch(Code, "[dmyhs]", RegexOptions.IgnoreCase) Then Result.Add(Index)
                End If
                Index += 1UI
            Next
            Return Result
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly Values As New Dictionary(Of Long, Object)
        Private FirstColumn As Integer = Integer.MaxValue
        Private LastColumn As Integer

        ''' <summary>The columns from the first to the last that hold a value; A1 alone when none does.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If LastColumn = 0 Then Return New Range(Nothing, 1, 1)
                Return New Range(Nothing, FirstColumn, LastColumn - FirstColumn + 1)
            End Get
        End Property

        ''' <summary>One cell, by 1-based row and column as in Excel.</summary>
        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                If RowIndex < 1 OrElse ColumnIndex < 1 Then Throw New ArgumentOutOfRangeException(NameOf(RowIndex), "Excel rows and columns start at 1.")
                Dim Value As Object = Nothing
                Values.TryGetValue(Key(RowIndex, ColumnIndex), Value)
                Return New Range(Value, ColumnIndex, 1)
            End Get
        End Property

        Friend Sub New(Part As WorksheetPart, Strings As List(Of String), DateStyles As HashSet(Of UInteger), Date1904 As Boolean)
            ' Row and cell references may be left out of the file; then each follows the one before.
            Dim Rowx As Integer = 0
            For Each Row As X.Row In Part.Worksheet.Descendants(Of X.Row)()
                Rowx = If(Row.RowIndex Is Nothing, Rowx + 1, CInt(Row.RowIndex.Value))
                Dim Colx As Integer = 0
                For Each Cell As X.Cell In Row.Elements(Of X.Cell)()
                    Colx = If(Cell.CellReference Is Nothing, Colx + 1, ColumnOf(Cell.CellReference.Value))
                    Dim Value As Object = ReadCell(Cell, Strings, DateStyles, Date1904)
                    If Value Is Nothing Then Continue For
                    Values(Key(Rowx, Colx)) = Value
                    FirstColumn = System.Math.Min(FirstColumn, Colx)
                    LastColumn = System.Math.Max(LastColumn, Colx)
                Next
            Next
        End Sub

        Private Shared Function Key(Rowx As Integer, Colx As Integer) As Long
            Return CLng(Rowx) * 100000L + Colx
        End Function

        ''' <summary>"AB12" gives 28.</summary>
        Private Shared Function ColumnOf(Reference As String) As Integer
            Dim Colx As Integer = 0
            For Each C As Char In Reference.ToUpperInvariant
                If C < "A"c OrElse C > "Z"c Then Exit For
                Colx = Colx * 26 + (AscW(C) - AscW("A"c) + 1)
            Next
            Return Colx
        End Function

        ''' <summary>The value as Excel's Value gives it: String, Double, Boolean or Date; Nothing when
        ''' empty. An error cell gives its text, such as "#N/A", where Excel gives an error number.</summary>
        Private Shared Function ReadCell(Cell As X.Cell, Strings As List(Of String), DateStyles As HashSet(Of UInteger), Date1904 As Boolean) As Object
            Dim Kind As String = If(Cell.DataType Is Nothing, "n", Cell.DataType.InnerText)
            If Kind = "inlineStr" Then Return If(Cell.InlineString Is Nothing, Nothing, Workbook.TextOf(Cell.InlineString))
            If Cell.CellValue Is Nothing Then Return Nothing
            Dim Raw As String = Cell.CellValue.Text
            Select Case Kind
                Case "s" : Return Strings(Integer.Parse(Raw, CultureInfo.InvariantCulture))
                Case "b" : Return Raw.Trim = "1"
                Case "str", "e" : Return Raw
                Case "d" : Return Date.Parse(Raw, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
            End Select
            If Raw = "" Then Return Nothing
            Dim Number As Double = Double.Parse(Raw, NumberStyles.Float, CultureInfo.InvariantCulture)
            If Cell.StyleIndex IsNot Nothing AndAlso DateStyles.Contains(Cell.StyleIndex.Value) Then
                Return Date.FromOADate(Number + If(Date1904, 1462, 0))
            End If
            Return Number
        End Function
    End Class

    ''' <summary>A single cell as handed out by Worksheet.Cells, or the used columns of a sheet.</summary>
    Public Class Range
        Public ReadOnly Property Value As Object
        ''' <summary>The first column, 1-based.</summary>
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Count As Integer

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        Friend Sub New(Value As Object, Column As Integer, Count As Integer)
            Me.Value = Value
            Me.Column = Column
            Me.Count = Count
        End Sub
    End Class
End Namespace
