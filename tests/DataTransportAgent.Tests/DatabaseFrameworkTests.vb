Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities
Imports Xunit

''' <summary>
''' Each test builds its SQL or runs its query through the library's own formatting, so the asserted
''' text is exactly what the library writes.
''' </summary>
Public Class DatabaseFrameworkTests

    <Fact>
    Public Sub DBUpdaterWritesInsertAndUpdateSql()
        ' The arguments are the table, an empty where clause and the date delimiter. With the
        ' fourth argument left out, Date.MinValue is written as NULL, as the Paid field shows.
        Dim U As New DBUpdater("T", "", "'")
        ' The single quote inside the value is doubled, so 'O''Brien' stays one literal.
        U.AddField("Name", "O'Brien")
        ' The format string lays out the date between the delimiters: 5 January 2024 becomes
        ' '05-01-2024'.
        U.AddField("Sold", New Date(2024, 1, 5), "dd-MM-yyyy")
        U.AddField("Paid", Date.MinValue, "dd-MM-yyyy")
        ' The True flag turns a zero into NULL; Qty below passes False and keeps its number.
        U.AddField("Tax", 0.0, True)
        ' A sum such as 2.97 + 0.37 is written as the number it stands for, with no float noise.
        U.AddField("Qty", 2.97 + 0.37, False)
        ' Booleans are written bare, with no quotes.
        U.AddField("Done", True)
        ' Columns and values come out in the order the fields were added.
        Assert.Equal("insert into T (Name, Sold, Paid, Tax, Qty, Done) values ('O''Brien', '05-01-2024', NULL, NULL, 3.34, True)", U.InsertSQL)
        ' A where clause set after construction still reaches UpdateSQL, which appends it after
        ' "where".
        U.WhereClause = "Id=1"
        Assert.Equal("update T set Name='O''Brien', Sold='05-01-2024', Paid=NULL, Tax=NULL, Qty=3.34, Done=True where Id=1", U.UpdateSQL)
        ' Without the empty-date rule, Date.MinValue is a date like any other.
        Dim Kept As New DBUpdater("T", "", "#", False)
        Kept.AddField("W", Date.MinValue, "yyyy MM d HH:mm:ss")
        ' With an empty where clause the update has no where part at all, so it would touch every
        ' row.
        Assert.Equal("update T set W=#0001 01 1 00:00:00#", Kept.UpdateSQL)
    End Sub

    <Fact>
    Public Sub FormatFieldValueWritesEachDialectsLiterals()
        Dim Access As New MSAccess, Odbc As New ODBCDatabase, Sql As New MSSqlServer
        Assert.Equal("#2024-01-05 00:00:00#", Access.FormatFieldValue("2024 01 05", ColumnTypes.dbDate))
        Assert.Equal("True", Access.FormatFieldValue("True", ColumnTypes.dbBit))
        Assert.Equal("'a''b'", Access.FormatFieldValue("a'b"))
        ' The ODBC escape form pads the day: "5" becomes "05".
        Assert.Equal("{ts '2024-01-05 13:22:11'}", Odbc.FormatFieldValue("2024 01 5 13:22:11", ColumnTypes.dbDateTime))
        Assert.Equal("FALSE", Odbc.FormatFieldValue("False", ColumnTypes.Boolean))
        Assert.Equal("'2024-01-05T00:00:00'", Sql.FormatFieldValue("2024-01-05", ColumnTypes.Date))
        ' SQL Server writes a boolean as 1, not as True.
        Assert.Equal("1", Sql.FormatFieldValue("True", ColumnTypes.DBBoolean))
        ' An empty value of a non-text type becomes NULL rather than ''.
        Assert.Equal("NULL", Sql.FormatFieldValue("", ColumnTypes.dbInteger))
        ' Names that come already quoted are quoted once, in the dialect's way.
        Assert.Equal("""Id""", Odbc.FormatColumnName("[Id]"))
        Assert.Equal("[dbo].[Order Lines]", Sql.FormatTableName("""Order Lines""", "dbo"))
    End Sub

    ''' <summary>
    ''' Each call makes a zero-byte .mdb with a GUID name in the temp folder, so runs never share a
    ''' file.
    ''' </summary>
    Private Shared Function NewAccessFile() As String
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath, "dta-jet-" & Guid.NewGuid.ToString("N") & ".mdb")
        IO.File.WriteAllBytes(Path, New Byte() {})
        Return Path
    End Function

    <Fact>
    Public Sub JetSqlAsThePartsSendItRunsOnMSAccess()
        Dim Path As String = NewAccessFile()
        Dim DB As New MSAccess(Path)
        Try
            ' The table does not exist yet, so the first query must throw.
            Assert.ThrowsAny(Of Exception)(Sub() DB.RunSQL("select top 1 * from [QueuedFiles]"))
            DB.RunSQL("create table QueuedFiles (FileName memo, [Key] string, DBSynch_WhenLastSynch datetime, DBSynch_DeletedFromSource bit)")
            For Each Name As String In {"/b/Zeta.txt", "/b/alpha.txt", "/b/beta.txt"}
                ' As 007 queues a file: the empty date written as a date, so the query below finds it.
                Dim U As New DBUpdater("QueuedFiles", "", "#", False)
                U.AddField("FileName", Name)
                U.AddField("[Key]", "007")
                U.AddField("DBSynch_WhenLastSynch", Date.MinValue, "yyyy MM d HH:mm:ss")
                U.AddField("DBSynch_DeletedFromSource", False)
                DB.RunSQL(U.InsertSQL)
            Next
            ' The key is given in upper case and the stored name in lower case; the match relies
            ' on Jet comparing without case, and exactly one row must change.
            Dim Sent As New DBUpdater("QueuedFiles", "FileName=" & DB.FormatFieldValue("/B/ALPHA.TXT", ColumnTypes.dbText), "#", False)
            Sent.AddField("DBSynch_WhenLastSynch", New Date(2024, 1, 5, 13, 22, 11), "yyyy MM d HH:mm:ss")
            Assert.Equal(1, DB.RunSQL(Sent.UpdateSQL))

            ' Only the two rows still holding the empty date match; alpha was moved to 2024 just
            ' above.
            Dim Pending As DataTable = DB.GetDT("select * from QueuedFiles where DBSynch_WhenLastSynch=" & DB.FormatFieldValue(Date.MinValue.ToString("yyyy MM dd"), ColumnTypes.dbDate) &
                                                " and DBSynch_DeletedFromSource=" & DB.FormatFieldValue("False", ColumnTypes.dbBit) & " order by FileName", False)
            ' Text compares and sorts without case, as Jet does ("beta" before "Zeta").
            Assert.Equal({"/b/beta.txt", "/b/Zeta.txt"}, Pending.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("FileName"))).ToArray)
            ' A text column keeps the leading zeros of "007".
            Assert.Equal("007", Pending.Rows(0)("Key"))
            Assert.Equal(Date.MinValue, Pending.Rows(0)("DBSynch_WhenLastSynch"))
            ' Jet reads this literal month first, so 1/5/2024 is 5 January.
            Assert.Equal("/b/alpha.txt", DB.GetScalar("select top 1 FileName from QueuedFiles where DBSynch_WhenLastSynch=#1/5/2024 1:22:11 PM# order by FileName"))
            ' Jet's count comes back as a Long, hence 3L; no row was flagged as deleted.
            Assert.Equal(3L, DB.GetScalar("select count(*) from QueuedFiles where DBSynch_DeletedFromSource=False"))

            Assert.Equal("QueuedFiles", DB.db_GetTables.Rows(0)(1))
            Dim Columns As ArrayList = DB.db_GetColumns(DB.FormatTableName("QueuedFiles"))
            ' Both memo and string columns read back as dbString.
            Assert.Equal({ColumnTypes.dbString, ColumnTypes.dbString, ColumnTypes.dbDateTime, ColumnTypes.dbBit}, Columns.Cast(Of Column).Select(Function(C) C.SQLColumnType).ToArray)
        Finally
            ' The connection is disposed before the file is deleted, so the file can be removed.
            DB.Dispose()
            IO.File.Delete(Path)
        End Try
    End Sub

End Class
