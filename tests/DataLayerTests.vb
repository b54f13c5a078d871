''' <summary>
''' Tests the data layer against a fresh SQLite file. The constructor creates the schema with three
''' Gdrive_info rows, writes shop.ini with DBNAME naming that file, moves the current directory to
''' the temp folder and then builds the data layer. Results are read back through a separate
''' classConnection on the same file.
''' </summary>
Public Class DataLayerTests
    Dim cn As classConnection
    Dim dl As bkpuloadgdrive_datalayer.bkpuloadgdrive_datalayer

    Sub New()
        Dim dir = AppContext.BaseDirectory, db = IO.Path.GetRandomFileName()
        cn = New classConnection(dir & db)
        ' The schema and the seed rows (statuses upload, pending and done) run as one batch, and
        ' True closes the connection afterwards.
        cn.ExecuteQry(IO.File.ReadAllText(dir & "schema.sql") & "insert into Gdrive_info(gi_id,gi_status) values (1,'upload'),(2,'pending'),(3,'done')", True, Nothing, 30)
        IO.File.WriteAllText(dir & "shop.ini", "[LOCAL]" & vbLf & "DBNAME=" & db)
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        dl = New bkpuloadgdrive_datalayer.bkpuloadgdrive_datalayer("shop")
    End Sub

    Function Info(cols As String) As String
        Return String.Join("|", cn.GetDataTable("select " & cols & " from Gdrive_info where gi_id=1", Nothing).Rows(0).ItemArray)
    End Function

    <Fact> Sub OpensTheProductsDatabaseAndReadsTheCustomerId()
        cn.ExecuteQry("insert into med_shop_mast values ('C7')", True, Nothing, 30)
        Assert.Equal("C7", dl.getCustId())
    End Sub

    <Fact> Sub GetPendingListsUploadAndPending()
        ' Rows 1 and 2 are expected, and row 3, with status done, is left out.
        Assert.Equal("1,2", String.Join(",", From r In dl.getPending().AsEnumerable() Select r("gi_id")))
    End Sub

    <Fact> Sub UpdateStatusBranches()
        dl.updateStatus("1", "pending", "https://u")
        ' Pending is expected to store the URI and a start time, and SQLite returns the "is not
        ' null" check as 1.
        Assert.Equal("pending|https://u|1", Info("gi_status,gi_uri,gi_starttime is not null"))
        dl.updateStatus("1", "uploading", progress:="50")
        ' Uploading changes only the progress, so the status stays pending.
        Assert.Equal("pending|50", Info("gi_status,gi_progress"))
        dl.updateStatus("1", "completed", progress:="100")
        Assert.Equal("completed|100|1", Info("gi_status,gi_progress,gi_endtime is not null"))
        dl.updateStatus("1", "failed")
        ' Failed is expected to keep the URI and progress set by the earlier updates.
        Assert.Equal("failed|https://u|100", Info("gi_status,gi_uri,gi_progress"))
    End Sub

    <Fact> Sub UpdateUserDtlKeepsOnlyTheLatestAccount()
        dl.updateUserDtl("Ann", "a@x", "p", "10", "1")
        dl.updateUserDtl("O'Neil", "o@x", "p", "10", "2")
        Dim t = cn.GetDataTable("select gd_name,gd_BytesUsed from Gdrive_dtl", Nothing)
        ' The earlier account is replaced, the quote in O'Neil survives, and the last argument
        ' becomes gd_BytesUsed.
        Assert.Equal("1 O'Neil|2", t.Rows.Count & " " & String.Join("|", t.Rows(0).ItemArray))
    End Sub
End Class
