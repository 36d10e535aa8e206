' Uses the page as the host serves it, on the site and database that run.sh test starts.
Public Class AdmissionRequisitionTests
    Implements IDisposable

    Private Shared ReadOnly Config As XDocument = XDocument.Load("../../src/web.config")
    Private Shared ReadOnly ConnectionString As String = Config...<connectionStrings>.<add>.@connectionString
    Private Shared ReadOnly HoCode As String = Setting("HoCode")
    Private Shared ReadOnly PageUrl As String = Environment.GetEnvironmentVariable("SITE") & "/Casualty/AdmissionRequistion.aspx"

    Private ReadOnly _client As New HttpClient()
    Private ReadOnly _mark As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    <Fact>
    Public Sub ListsTheHospitalsOpenRequisitions()
        Scalar("INSERT INTO admission_requisition (vrq_hocode, vrd_date, pt_no, sac_alias, ptc_ptname, refferedto, refferedby, vrd_visitdate, vrc_remarks, vsc_type) " &
               "VALUES (@p0, '2026-12-14 21:05:07', @p1, 'Mrs.', 'Ann Lee', 'Rao', 'Menon', '2026-12-14', 'Chest pain', 'P')", HoCode, "O" & _mark)
        Add("C" & _mark, HoCode, "Y")
        Add("H" & _mark, HoCode & "0")
        Dim html As String = Open()
        Assert.Matches("14/12/2026 09:05:07[^<]*</td>\s*<td[^>]*>\s*O" & _mark & "\s*</td>\s*<td[^>]*>\s*Mrs.\s*Ann Lee\s*</td>\s*" &
                       "<td[^>]*>\s*Dr.\s*Rao\s*</td>\s*<td[^>]*>\s*Dr.\s*Menon\s*</td>\s*<td[^>]*>\s*(12/14|14/12)/2026[^<]*</td>\s*" &
                       "<td[^>]*>\s*<label>Chest pain</label>\s*<span class='Priority'><b>OB", html)
        Assert.DoesNotContain("C" & _mark, html)
        Assert.DoesNotContain("H" & _mark, html)
    End Sub

    Private Shared Function Setting(ByVal key As String) As String
        Return Config...<appSettings>.<add>.First(Function(s) s.@key = key).@value
    End Function

    Private Shared Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
        Using con As New NpgsqlConnection(ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Adds a requisition and returns its number.
    Private Function Add(ByVal ptNo As String, ByVal hoCode As String, Optional ByVal close As String = "N") As String
        Return Scalar("INSERT INTO admission_requisition (vrq_hocode, pt_no, vrc_close) VALUES (@p0, @p1, @p2) RETURNING vrq_slno", hoCode, ptNo, close).ToString()
    End Function

    Private Function Open() As String
        Return _client.GetStringAsync(PageUrl).Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Scalar("DELETE FROM admission_requisition WHERE pt_no LIKE @p0", "%" & _mark)
    End Sub

End Class
