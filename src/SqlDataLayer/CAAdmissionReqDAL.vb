Namespace Cylaza.Mediware.CAS.SqlDataLayer

    Public Class CAAdmissionReqDAL

        ''' <summary>
        ''' This is read once for each instance; if web.config has no Casualty entry, creating the
        ''' instance throws.
        ''' </summary>
        Private ReadOnly _connectionString As String = ConfigurationManager.ConnectionStrings("Casualty").ConnectionString

        ' The hospital's open requisitions.
        Public Function GetAdmissionRequisition(ByVal hoCode As String) As DataTable
            Dim dt As New DataTable
            ' Only rows with vrc_close 'N' are open, and the oldest vrd_date comes first.
            Using da As New NpgsqlDataAdapter("SELECT * FROM admission_requisition WHERE vrq_hocode = @hocode AND vrc_close = 'N' ORDER BY vrd_date", _connectionString)
                da.SelectCommand.Parameters.AddWithValue("hocode", hoCode)
                ' Fill opens the connection and closes it again.
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ' Closes the given requisitions in one transaction: all of them or none.
        Public Sub UpdateAdmissionRequisition(ByVal requisitions As List(Of Domain.AdmissionRequisitionDto))
            Using con As New NpgsqlConnection(_connectionString)
                con.Open()
                Using tran = con.BeginTransaction()
                    For Each req In requisitions
                        ' Each row gets its own command, but all of them are enlisted in the same
                        ' transaction.
                        Using cmd As New NpgsqlCommand("UPDATE admission_requisition SET vrc_close = @close, vrc_closeduscode = @uscode, vrc_closeddate = @closeddate WHERE vrq_slno = @slno", con, tran)
                            cmd.Parameters.AddWithValue("close", req.VRC_CLOSE)
                            cmd.Parameters.AddWithValue("uscode", req.VRC_CLOSEDUSCODE)
                            cmd.Parameters.AddWithValue("closeddate", req.CLOSEDDATE)
                            ' A non-numeric VRQ_SLNO throws here, so Commit is never reached and
                            ' disposing the transaction rolls back the rows already updated.
                            cmd.Parameters.AddWithValue("slno", CInt(req.VRQ_SLNO))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' An empty list commits no change, and a number that matches no row updates
                    ' nothing and raises no error.
                    tran.Commit()
                End Using
            End Using
        End Sub

    End Class

End Namespace
