' Uses the page as the host serves it, on the site and database that run.sh test starts.
Public Class AdmissionRequisitionTests
    Implements IDisposable

    ''' <summary>
    ''' The path is taken from the current directory, so the tests must run two folders below the
    ''' one that holds src.
    ''' </summary>
    Private Shared ReadOnly Config As XDocument = XDocument.Load("../../src/web.config")
    ''' <summary>
    ''' The attribute axis on the matched entries gives the first entry's connectionString.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = Config...<connectionStrings>.<add>.@connectionString
    Private Shared ReadOnly HoCode As String = Setting("HoCode")
    ''' <summary>
    ''' If SITE is not set, the URL is relative and every request fails.
    ''' </summary>
    Private Shared ReadOnly PageUrl As String = Environment.GetEnvironmentVariable("SITE") & "/Casualty/AdmissionRequistion.aspx"

    Private ReadOnly _client As New HttpClient()
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own mark, and Dispose
    ''' removes only the rows whose patient numbers end with it.
    ''' </summary>
    Private ReadOnly _mark As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    <Fact>
    Public Sub ListsTheHospitalsOpenRequisitions()
        Scalar("INSERT INTO admission_requisition (vrq_hocode, vrd_date, pt_no, sac_alias, ptc_ptname, refferedto, refferedby, vrd_visitdate, vrc_remarks, vsc_type) " &
               "VALUES (@p0, '2026-12-14 21:05:07', @p1, 'Mrs.', 'Ann Lee', 'Rao', 'Menon', '2026-12-14', 'Chest pain', 'P')", HoCode, "O" & _mark)
        ' A closed row of this hospital and an open row under another hospital code must both stay
        ' off the list.
        Add("C" & _mark, HoCode, "Y")
        Add("H" & _mark, HoCode & "0")
        Dim html As String = Open()
        ' A stored time of 21:05:07 must show as 14/12/2026 09:05:07, both doctors get the prefix
        ' Dr., and the visit date may come in either day and month order.
        Assert.Matches("14/12/2026 09:05:07[^<]*</td>\s*<td[^>]*>\s*O" & _mark & "\s*</td>\s*<td[^>]*>\s*Mrs.\s*Ann Lee\s*</td>\s*" &
                       "<td[^>]*>\s*Dr.\s*Rao\s*</td>\s*<td[^>]*>\s*Dr.\s*Menon\s*</td>\s*<td[^>]*>\s*(12/14|14/12)/2026[^<]*</td>\s*" &
                       "<td[^>]*>\s*<label>Chest pain</label>\s*<span class='Priority'><b>OB", html)
        Assert.DoesNotContain("C" & _mark, html)
        Assert.DoesNotContain("H" & _mark, html)
    End Sub

    <Fact>
    Public Sub RefreshListsARequisitionAddedSinceTheListOpened()
        ' The page opens before the row exists, so only the refresh post-back can list it.
        Dim html As String = Open()
        Dim added As String = Add("R" & _mark, HoCode)
        Assert.Contains(added, Rows(PostBack(html, "btnRefresh")).Keys)
    End Sub

    <Fact>
    Public Sub SaveClosesTheTickedRequisitions()
        Dim first As String = Add("A" & _mark, HoCode), second As String = Add("B" & _mark, HoCode), other As String = Add("C" & _mark, HoCode)
        Dim html As String = Open()
        Dim listed As Dictionary(Of String, String) = Rows(html)
        ' A ticked checkbox is posted as on under its row's prefix, and a row left unticked sends
        ' nothing, as a browser does.
        Dim page As String = PostBack(html, "btnSave", listed(first) & "chkReqClose", "on", listed(second) & "chkReqClose", "on")
        Assert.Contains("ShowError('Info','Data Updated Successfully ')", page)
        ' Intersect keeps only this test's rows, since other open requisitions may be listed as
        ' well.
        Assert.Equal({other}, Rows(page).Keys.Intersect({first, second, other}))
        ' Both closed rows must carry the configured UserCode and a close time within a minute of
        ' the database clock.
        Assert.Equal(2L, Scalar("SELECT count(*) FROM admission_requisition WHERE vrq_slno IN (@p0, @p1) AND vrc_close = 'Y' AND vrc_closeduscode = @p2 " &
                                "AND vrc_closeddate > localtimestamp - interval '1 minute'", CInt(first), CInt(second), Setting("UserCode")))
        Assert.Equal("N", Scalar("SELECT vrc_close FROM admission_requisition WHERE vrq_slno = @p0", CInt(other)))
    End Sub

    <Fact>
    Public Sub SaveClosesNothingWhenNoneIsTickedOrANumberIsBad()
        Dim first As String = Add("A" & _mark, HoCode), second As String = Add("B" & _mark, HoCode)
        Dim html As String = PostBack(Open(), "btnSave")
        Assert.Contains("ShowError('Info','Select Any Row')", html)
        ' The bad number comes second: the first row's update must be rolled back with it.
        Dim listed As Dictionary(Of String, String) = Rows(html)
        ' The x overwrites the number that PostBack copied from the second row's hidden field.
        Dim page As String = PostBack(html, "btnSave", listed(first) & "chkReqClose", "on", listed(second) & "chkReqClose", "on", listed(second) & "hdslno", "x")
        Assert.Contains("ShowError('Info','Data cannot be saved')", page)
        ' A count of 0 means neither row left 'N'.
        Assert.Equal(0L, Scalar("SELECT count(*) FROM admission_requisition WHERE vrq_slno IN (@p0, @p1) AND vrc_close <> 'N'", CInt(first), CInt(second)))
    End Sub

    Private Shared Function Setting(ByVal key As String) As String
        ' First throws if web.config has no setting with this key.
        Return Config...<appSettings>.<add>.First(Function(s) s.@key = key).@value
    End Function

    Private Shared Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Using con As New NpgsqlConnection(ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    ' Values bind to @p0, @p1 and so on in order, and they must have the column's
                    ' type already, so numbers are passed through CInt.
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                ' Only the first column of the first row is returned, and count(*) comes back as a
                ' Long, so the tests compare it with 2L and 0L.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Adds a requisition and returns its number.
    Private Function Add(ByVal ptNo As String, ByVal hoCode As String, Optional ByVal close As String = "N") As String
        ' RETURNING gives back the new row's number, and it is turned into text to match the
        ' numbers that Rows reads from the page.
        Return Scalar("INSERT INTO admission_requisition (vrq_hocode, pt_no, vrc_close) VALUES (@p0, @p1, @p2) RETURNING vrq_slno", hoCode, ptNo, close).ToString()
    End Function

    Private Function Open() As String
        ' The call blocks until the whole page has been read.
        Return _client.GetStringAsync(PageUrl).Result
    End Function

    ' Posts the page back as the browser does: its hidden fields, the given name and value pairs, and the event's target.
    Private Function PostBack(ByVal html As String, ByVal target As String, ByVal ParamArray fields As String()) As String
        ' ASP.NET reads __EVENTTARGET to choose the control whose event it raises, so a button can
        ' be pressed without posting its own name.
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}}
        For Each input As Match In Regex.Matches(html, "<input [^>]*type=""hidden""[^>]*>")
            Dim name As String = Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value
            ' If a name appears twice, the first hidden input wins, and the pairs added below
            ' overwrite any copied value.
            If Not form.ContainsKey(name) Then form(name) = Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value
        Next
        For i As Integer = 0 To fields.Length - 1 Step 2
            ' The fields alternate between name and value, so an odd count throws.
            form(fields(i)) = fields(i + 1)
        Next
        Return _client.PostAsync(PageUrl, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    ' The listed requisitions' numbers, each with its repeater row's name prefix.
    Private Shared Function Rows(ByVal html As String) As Dictionary(Of String, String)
        ' Each match gives a prefix such as Rptrpatientlist$...$ and the row's number, and a
        ' repeated number makes ToDictionary throw.
        Return Regex.Matches(html, "name=""(Rptrpatientlist\$\w+\$)hdslno""[^>]*value=""(\d+)""").Cast(Of Match)().ToDictionary(Function(m) m.Groups(2).Value, Function(m) m.Groups(1).Value)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' This deletes every row whose pt_no ends with this test's mark, the full insert included.
        Scalar("DELETE FROM admission_requisition WHERE pt_no LIKE @p0", "%" & _mark)
    End Sub

End Class
