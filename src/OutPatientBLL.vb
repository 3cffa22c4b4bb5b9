Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>Reads the audit log tables of AuditLog.sql.</summary>
    Public Class OutPatientBLL

        ''' <summary>
        ''' Each row pairs a module's display name with the short code that PATIENT_AUDIT.APC_MODULE
        ''' holds, the key GetAuditLogReport joins on.
        ''' </summary>
        Public Function GetModule() As DataTable
            Dim _DT As New DataTable
            Using _DA As New NpgsqlDataAdapter("SELECT MODL_NAME, SHT_NAME FROM AUDIT_MODULE ORDER BY MODL_NAME",
                                               ConfigurationManager.ConnectionStrings("AuditLog").ConnectionString)
                ' Given only a connection string, the adapter opens and closes its own connection
                ' inside Fill.
                _DA.Fill(_DT)
            End Using
            Return _DT
        End Function

        ''' <summary>Audit rows from FDate 00:00 to the end of TDate; Filter is appended to the WHERE clause as given.</summary>
        Public Function GetAuditLogReport(ByVal FDate As Date, ByVal TDate As Date, ByVal Filter As String) As DataTable
            Dim _DT As New DataTable
            ' Filter is joined straight after the date test, so it must start with its own space
            ' and connective, such as " AND PT_NO = ..."; action codes other than M or C come back
            ' null.
            Using _DA As New NpgsqlDataAdapter("SELECT M.MODL_NAME AS Module, APD_DATE, APC_DOCNO, PT_NO, IPNO, APC_TYPE," &
                                               " CASE APC_ACTION WHEN 'M' THEN 'Modify' WHEN 'C' THEN 'Cancel' END AS ACTION," &
                                               " APC_BEFORE, APC_AFTER, APC_USER AS ""user""" &
                                               " FROM PATIENT_AUDIT A JOIN AUDIT_MODULE M ON M.SHT_NAME = A.APC_MODULE" &
                                               " WHERE APD_DATE >= @FDate AND APD_DATE < @TDate" & Filter & " ORDER BY APD_DATE",
                                               ConfigurationManager.ConnectionStrings("AuditLog").ConnectionString)
                _DA.SelectCommand.Parameters.AddWithValue("FDate", FDate.Date)
                ' The upper bound is exclusive: TDate 5 March gives 6 March 00:00, so rows up to 5
                ' March 23:59:59 are included.
                _DA.SelectCommand.Parameters.AddWithValue("TDate", TDate.Date.AddDays(1))
                _DA.Fill(_DT)
            End Using
            Return _DT
        End Function

    End Class
End Namespace
