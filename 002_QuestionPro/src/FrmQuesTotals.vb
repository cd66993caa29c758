Option Explicit On

''' <summary>
''' Shows how many questions of PublicFiles match PublicSql (all questions when it is empty): one
''' row per question kind, or per set when PublicSetFlag is set, with a column per file, a Total
''' column and a Total row.
''' </summary>
Friend Class FrmQuesTotals

    Public PublicFiles As List(Of String)
    Public PublicSql As String = String.Empty
    Public PublicSetFlag As Boolean

    Private Sub FrmQuesTotals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim GroupCol As String = If(PublicSetFlag, "QuesSet", "QuesKind")
        Dim FileCount As Integer = PublicFiles.Count
        ' Each array holds one count per file, and its last slot the sum over all files.
        Dim Counts As New SortedDictionary(Of Integer, Integer())
        Dim Totals(FileCount) As Integer

        LsvColAdd(LsvExTotals, "Title", If(PublicSetFlag, "Set", "Kind"), 160, HorizontalAlignment.Left, -1, False)
        For I As Integer = 0 To FileCount - 1
            LsvColAdd(LsvExTotals, "File" & I, FilenameEdit(PublicFiles(I), True), 100, HorizontalAlignment.Right, -1, False)
            Dim Conn = SQLiteConn(PublicFiles(I))
            Dim Dr = SQLiteDr(Conn, "SELECT " & GroupCol & " AS GroupKey, COUNT(*) AS Total FROM Ques " & SqlWhere(PublicSql) & " GROUP BY " & GroupCol, 0)
            Do While Dr.Read()
                Dim Key As Integer = SqlGetValueInt(Dr, "GroupKey")
                Dim Count As Integer = SqlGetValueInt(Dr, "Total")
                If Not Counts.ContainsKey(Key) Then Counts(Key) = New Integer(FileCount) {}
                Counts(Key)(I) += Count
                Counts(Key)(FileCount) += Count
                Totals(I) += Count
                Totals(FileCount) += Count
            Loop
            Dr.Close()
            Dr.Dispose()
            Conn.Close()
            Conn.Dispose()
        Next
        LsvColAdd(LsvExTotals, "Total", "Total", 70, HorizontalAlignment.Right, -1, False)

        For Each Pair As KeyValuePair(Of Integer, Integer()) In Counts
            TotalsRow(RowTitle(Pair.Key), Pair.Value)
        Next
        Dim TotalItem As ListViewItem = TotalsRow("Total", Totals)
        TotalItem.Font = New Font(TotalItem.Font, FontStyle.Bold)

        ' The form widens so that every column shows.
        Dim ColsWidth As Integer = LsvExTotals.Columns.Cast(Of ColumnHeader).Sum(Function(Col) Col.Width)
        Width = Math.Max(Width, Width - LsvExTotals.Width + ColsWidth + 4 + SystemInformation.VerticalScrollBarWidth)
        CenterToScreen()
        FrmInit(Me, My.Resources.QuesTotals_16, "", PanBar, New Button() {ButExClose})
    End Sub

    Private Function RowTitle(ByVal Key As Integer) As String
        If PublicSetFlag Then
            ' Set 0 holds the questions that belong to no set.
            If Key = 0 Then Return "(no set)"
            Return "Set " & Key.ToString
        End If
        Dim Title As String = QuesKindTitle(Key)
        If Title = "" Then Title = "Kind " & Key.ToString
        Return Title
    End Function

    Private Function TotalsRow(ByVal Title As String, ByVal Counts() As Integer) As ListViewItem
        Dim Item As ListViewItem = LsvItemAdd(LsvExTotals, False, "")
        Item.SubItems("Title").Text = Title
        For I As Integer = 0 To PublicFiles.Count - 1
            Item.SubItems("File" & I).Text = Counts(I).ToString
        Next
        Item.SubItems("Total").Text = Counts(PublicFiles.Count).ToString
        Return Item
    End Function

End Class
