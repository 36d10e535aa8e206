Namespace Cylaza.Mediware.CAS.Core

    Public Class CAAdmissionReqBLL

        Public Sub UpdateAdmissionRequisition(ByVal requisitions As List(Of Domain.AdmissionRequisitionDto))
            ' Each call builds a new data layer, which reads the Casualty connection string as it
            ' is created.
            Dim dal As New SqlDataLayer.CAAdmissionReqDAL()
            dal.UpdateAdmissionRequisition(requisitions)
        End Sub

    End Class

End Namespace
