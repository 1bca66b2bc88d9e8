Namespace Cylaza.Sysatro.CAS.Domain

    ' A blood bag marked for crossmatch against a blood request.
    Public Class BBCrossMatchReservationDto
        Public Property BrCode As String
        Public Property BscBagNo As String
        Public Property PatientNo As String
        Public Property UserCode As String
        Public Property MHCode As String
    End Class

End Namespace
