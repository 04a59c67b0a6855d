Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalBLL
        Public Function RetrieveAsDt() As DataTable
            ' LIMIT 1 keeps at most one row, and with no HOSPITAL row the table comes back empty.
            Return DataAccess.GetTable("SELECT HospitalName, HospitalAddress1, HospitalAddress2, HospitalAddress3, HospitalAddress4, HospitalPhone, HospitalEmail FROM HOSPITAL LIMIT 1")
        End Function
    End Class
End Namespace
