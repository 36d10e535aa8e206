Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' VRQ_SLNO is held as text, and the data layer turns it into an integer with CInt.
    ''' </summary>
    Public Class AdmissionRequisitionDto
        Public Property VRQ_SLNO As String
        Public Property VRC_CLOSE As String
        Public Property VRC_CLOSEDUSCODE As String
        Public Property CLOSEDDATE As DateTime
    End Class

End Namespace
