' Shows a list of admission requisitions for the hospital code held in session and lets the user
' close selected ones. BindData loads the list into the Rptrpatientlist repeater on the first
' load, on refresh and after every save attempt. On save, each ticked row becomes a DTO that is
' sent to the business layer in one batch. Client-side feedback goes through RunScript, which
' queues JavaScript such as ShowError messages and re-enabling btnSave.
Imports System
Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Data
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Partial Class Casualty_AdmissionRequistion

    Inherits System.Web.UI.Page


    Private Shared type As String = ""
    ''' <summary>
    ''' Replaced with a fresh table from the data layer on each BindData call.
    ''' </summary>
    Dim _dt As New DataTable
    Dim _CAAdmissionReqDAL As New CAAdmissionReqDAL()
    Dim _genFunction As New GenFunction

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            BindData()

        End If
    End Sub

    ''' <summary>
    ''' Clears the repeater before rebinding it. The scroll script is registered twice: once to run
    ''' at once, and once wrapped to run when the document is ready.
    ''' </summary>
    Public Sub BindData()
        _dt.Rows.Clear()
        Rptrpatientlist.DataSource = Nothing
        Rptrpatientlist.DataBind()
        _dt = _CAAdmissionReqDAL.GetAdmissionRequisition(Session("HoCode"))
        Rptrpatientlist.DataSource = _dt
        Rptrpatientlist.DataBind()

        RunScript("scrolltbl();", False)
        RunScript("scrolltbl();", True)

    End Sub
    ''' <summary>
    ''' The key is the current second plus a random number. Several blocks registered in one request
    ''' therefore get different keys, so ScriptManager does not drop them as duplicates.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            SaveAdmissionRequisition()
        Catch ex As Exception
            ' SaveAdmissionRequisition catches its own errors, so only exceptions that escape it
            ' reach this log.
            _genFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Private Sub SaveAdmissionRequisition()
        Try
            Dim _updatereq As List(Of AdmissionRequisitionDto) = New List(Of AdmissionRequisitionDto)()
            Dim _Admissionreq As CAAdmissionReqBLL = New CAAdmissionReqBLL()
            Dim _dtAdmissionRequisition As DataTable = New DataTable()

            ' Each ticked row is marked closed, with the current user and time, and keyed by the
            ' serial number from the row's hidden field.
            For i As Integer = 0 To Rptrpatientlist.Items.Count - 1
                If CType(Rptrpatientlist.Items(i).FindControl("chkReqClose"), HtmlInputCheckBox).Checked = True Then
                    Dim AdmissionRequisionclose As AdmissionRequisitionDto = New AdmissionRequisitionDto()
                    AdmissionRequisionclose.VRC_CLOSE = "Y"
                    AdmissionRequisionclose.VRC_CLOSEDUSCODE = Session("UserCode")
                    AdmissionRequisionclose.CLOSEDDATE = DateTime.Now
                    AdmissionRequisionclose.VRQ_SLNO = (CType(Rptrpatientlist.Items(i).FindControl("hdslno"), HtmlInputHidden)).Value
                    _updatereq.Add(AdmissionRequisionclose)
                End If

            Next
            ' If no row is ticked, nothing is sent. The button is re-enabled and the user is asked
            ' to select a row.
            If _updatereq.Count = 0 Then
                RunScript("$('#btnSave').removeAttr('disabled');", False)
                RunScript("ShowError('Info','Select Any Row')", False)
                BindData()

            Else
                _Admissionreq.UpdateAdmissionRequisition(_updatereq)
                RunScript("ShowError('Info','Data Updated Successfully ')", False)
                BindData()
                RunScript("$('#btnSave').removeAttr('disabled');", False)

            End If
        Catch ex As Exception

            ' On failure the list is reloaded and the button re-enabled, so the user can retry.
            BindData()
            RunScript("ShowError('Info','Data cannot be saved')", False)
            RunScript("$('#btnSave').removeAttr('disabled');", False)
        End Try


    End Sub


    Protected Sub btnRefresh_ServerClick(sender As Object, e As EventArgs) Handles btnRefresh.ServerClick
        BindData()
    End Sub
End Class
