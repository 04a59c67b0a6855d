Namespace Cylaza.Mediware.CAS.Domain
    Public Class OpConsultBLL
    End Class
End Namespace
