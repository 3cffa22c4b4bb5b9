Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL

        ''' <summary>Patient IDs follow the page's IP # rule: HoCode or the two letters, then an 8-digit number.</summary>
        Public Function PatientNumberConvert(ByVal Ptno As String) As String
            Return OP_PatientAuditLog.GetIpNumber(Ptno)
        End Function

    End Class
End Namespace
