''' <summary>
''' Reads and updates rows in Gdrive_info, which track file paths, URIs, status and progress, and
''' replaces the single account row in Gdrive_dtl, all through one classConnection. The constructor
''' must run its two setup calls before DBNAME is read and the connection opened. getPending selects
''' rows still waiting, and updateStatus moves them on. Every value is built into SQL text after
''' SqlText doubles its quotes.
''' </summary>
Public Class bkpuloadgdrive_datalayer
    Dim objCn As classConnection
    Dim dt As New DataTable
    Sub New(prdname As String)
        modApplicationPropertyInit_dotNet.InitApplicationPrep(prdname)
        initializeConnectionObject(prdname)
        Dim dbname As String = getLocalData("DBNAME", "LOCAL")
        objCn = New classConnection(dbname)
    End Sub
    Public Function getPending() As DataTable
        ' A row set to "uploading" keeps its earlier status, because updateStatus then writes only
        ' progress, so it is still returned here.
        Dim qry As String = "select gi_id,gi_path,gi_uri,gi_status from Gdrive_info where gi_status in ('upload','pending')"
        Return objCn.GetDataTable(qry, Nothing)
    End Function

    Public Sub updateStatus(gi_id As String, status As String, Optional uploadUri As String = "", Optional progress As String = "")
        Dim qry As String
        ' "pending" also stores the URI and start time, "uploading" writes progress only,
        ' "completed" adds end time and progress, and any other status is written alone.
        If status = "pending" Then
            qry = "update Gdrive_info set gi_status='" & SqlText(status) & "',gi_uri='" & SqlText(uploadUri) & "',gi_starttime=GETDATE() where gi_id='" & SqlText(gi_id) & "'"
        ElseIf status = "uploading" Then
            qry = "update Gdrive_info set gi_progress='" & SqlText(progress) & "' where gi_id='" & SqlText(gi_id) & "'"
        ElseIf status = "completed" Then
            qry = "update Gdrive_info set gi_status='" & SqlText(status) & "',gi_endtime=GETDATE(),gi_progress='" & SqlText(progress) & "' where gi_id='" & SqlText(gi_id) & "'"
        Else
            qry = "update Gdrive_info set gi_status='" & SqlText(status) & "' where gi_id='" & SqlText(gi_id) & "'"
        End If

        objCn.ExecuteQry(qry, True, Nothing, 30000)
    End Sub

    Public Sub updateUserDtl(gd_name As String, gd_email As String, gd_pic As String, gd_BytesTotal As String, gd_BytesUsed As String)
        Dim query As String
        ' Deleting first leaves at most the one inserted row.
        objCn.ExecuteQry("delete from Gdrive_dtl", True, Nothing, 30000)
        query = "insert into Gdrive_dtl(gd_name,gd_email,gd_pic,gd_BytesTotal,gd_BytesUsed) values ('" & SqlText(gd_name) & "','" & SqlText(gd_email) & "','" & SqlText(gd_pic) & "','" & SqlText(gd_BytesTotal) & "','" & SqlText(gd_BytesUsed) & "')"
        objCn.ExecuteQry(query, True, Nothing, 30000)
    End Sub

    Public Function getCustId() As String
        Dim qry As String = "select msm_customerid from med_shop_mast"
        getCustId = objCn.GetValueFromTbl(qry, True, Nothing, 30)
    End Function

    Private Shared Function SqlText(value As String) As String
        ' Doubling quotes keeps a value inside its quoted literal: it's becomes it''s.
        Return Replace(value, "'", "''")
    End Function
End Class
