Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL
        ''' <summary>The patient number as it is stored: ten characters, zero-padded on the left.</summary>
        Public Function PatientNumberConvert(ByVal ptno As String) As String
            Return Microsoft.VisualBasic.Right("0000000000" & ptno, 10)
        End Function
    End Class
End Namespace
