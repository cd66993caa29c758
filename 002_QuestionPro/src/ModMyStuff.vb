''' <summary>
''' Keeps lists of verse keys in a small SQLite file, one list per position in MyVerses.
''' MyStuffCreate builds the file and its two-column MyStuffVerse table. MyStuffVerseRead empties
''' every list, refills them from that table and shows the wait cursor while it reads.
''' </summary>
Public Module ModMyStuff

    Public Sub MyStuffCreate()

        'base file
        ModSql.SQLiteCreate(ModSt.FileDriver("", False), MyStuffFile, ExtFromFile(MyStuffFile), "")

        Dim SqlList As New List(Of String)
        SqlList.Add("CREATE TABLE MyStuffVerse (MyStuffVerseIndex INTEGER, MyStuffVerseKey INTEGER )")
        ModSql.SQLiteCmd(MyStuffFile, SqlList)

    End Sub

    Public Sub MyStuffVerseRead(ShowProgress As Boolean)
        For Index = 0 To MyVerses.Count - 1
            MyVerses(Index).Clear()
        Next

        UpdateCursor(ShowProgress, Cursors.WaitCursor)
        Dim MyStuffXConn As SQLite.SQLiteConnection = SQLiteConn(ModSettings.MyStuffFile)

        Dim MyStuffXDr As SQLite.SQLiteDataReader = SQLiteDr(
            MyStuffXConn,
            "SELECT * FROM MyStuffVerse ORDER BY MyStuffVerseIndex, MyStuffVerseKey",
            0)

        If MyStuffXDr.HasRows Then
            While MyStuffXDr.Read
                Dim Index As Integer = SqlGetValueInt(MyStuffXDr, "MyStuffVerseIndex")
                Dim Key As Integer = SqlGetValueInt(MyStuffXDr, "MyStuffVerseKey")
                ' Each stored MyStuffVerseIndex must already be a valid position in MyVerses. Rows
                ' arrive sorted by index and then key, so every list ends up with its keys in
                ' ascending order.
                MyVerses(Index).Add(Key)
            End While
        End If
        MyStuffXDr.Close()
        MyStuffXDr.Dispose()
        MyStuffXConn.Close()
        MyStuffXConn.Dispose()
        UpdateCursor(ShowProgress, Cursors.Default)
    End Sub


End Module
