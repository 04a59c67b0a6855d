Imports MySqlConnector

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Builds the booking list and the doctor and nurse pickers, each as one parameterised query
    ''' through DataAccess.GetTable.
    ''' </summary>
    Public Class TheaterBLL

        ''' <summary>The bookings whose surgery falls from fromDate to toDate; filter is a list of conditions, each ending in "and ".</summary>
        Public Function GetBookingList(ByVal fromDate As Date, ByVal toDate As Date, ByVal filter As String, ByVal hoCode As String) As DataTable
            ' filter is pasted between WHERE and the fixed conditions, so it must be empty or end
            ' in "and ". The inner joins drop bookings without a matching patient or theatre,
            ' while the left join keeps bookings without a surgery. The age columns split the age:
            ' someone born 14 months and 5 days ago gets PTN_YEARAGE 1, PTN_MONTHAGE 2 and
            ' PTN_DAYAGE 5. Bookcnt counts every booking of the same visit, this one included.
            ' Surgon joins the surgeons' names with commas, in name order.
            Dim sql As String = "SELECT THEATBOOK.TB_SLNO, THEATBOOK.VSC_SLNOUNIQ, THEATBOOK.PT_NO AS PatientNo, PATIENT.PTC_PTNAME AS PatientName," &
                " THEATBOOK.IP_NO AS IPNO, CASE WHEN THEATBOOK.IP_NO IS NULL THEN 'O' ELSE 'I' END AS PAT_TYPE, PATIENT.PTC_SEX AS Gender," &
                " TIMESTAMPDIFF(YEAR, PATIENT.PTD_DOB, CURDATE()) AS PTN_YEARAGE, MOD(TIMESTAMPDIFF(MONTH, PATIENT.PTD_DOB, CURDATE()), 12) AS PTN_MONTHAGE," &
                " DATEDIFF(CURDATE(), TIMESTAMPADD(MONTH, TIMESTAMPDIFF(MONTH, PATIENT.PTD_DOB, CURDATE()), PATIENT.PTD_DOB)) AS PTN_DAYAGE," &
                " THEATRE.THC_NAME AS TheatreName, THEATBOOK.TH_CODE AS TheatreCode, THEATBOOK.TBD_SURGERYDATE AS ScheduledTime," &
                " (SELECT GROUP_CONCAT(DOCTOR.DOC_NAME ORDER BY DOCTOR.DOC_NAME SEPARATOR ',') FROM THEATSURGEON JOIN DOCTOR ON DOCTOR.DO_CODE = THEATSURGEON.DO_CODE" &
                " WHERE THEATSURGEON.TB_SLNO = THEATBOOK.TB_SLNO) AS Surgon, THEATBOOK.DO_CODE, SURMAST.SRC_DESC AS Surgery, THEATBOOK.TBD_COMPLETED AS SurgCompltedDate," &
                " (SELECT COUNT(*) FROM THEATBOOK VISITBOOK WHERE VISITBOOK.VSC_SLNOUNIQ = THEATBOOK.VSC_SLNOUNIQ) AS Bookcnt," &
                " THEATBOOK.ANC_DESC AS Anc_Desc, THEATBOOK.ICD_DESC AS ICDDescription, THEATBOOK.TBC_EMERGENCY, NVL(THEATBOOK.EMR_DIAGNOSIS, '-1') AS EMRDIAGNOSIS," &
                " NVL(THEATBOOK.INS_STATUS, '') AS INS_STATUS, THEATBOOK.TBC_RESCHEDULE, PATIENT.PTC_PTTYPE, THEATBOOK.TBC_SCLASS AS sclass" &
                " FROM THEATBOOK JOIN PATIENT ON PATIENT.PT_NO = THEATBOOK.PT_NO JOIN THEATRE ON THEATRE.TH_CODE = THEATBOOK.TH_CODE" &
                " LEFT JOIN SURMAST ON SURMAST.SR_CODE = THEATBOOK.SR_CODE" &
                " WHERE " & filter & " THEATRE.HO_CODE = @HoCode AND THEATBOOK.TBD_SURGERYDATE >= @FromDate AND THEATBOOK.TBD_SURGERYDATE < @ToDate" &
                " ORDER BY THEATBOOK.TBD_SURGERYDATE, THEATBOOK.TB_SLNO"
            ' The range covers whole days, half-open: times are dropped and toDate moves to the
            ' next midnight, so fromDate equal to toDate still covers that whole day.
            Return DataAccess.GetTable(sql, New MySqlParameter("@HoCode", hoCode), New MySqlParameter("@FromDate", fromDate.Date), New MySqlParameter("@ToDate", toDate.Date.AddDays(1)))
        End Function

        ''' <summary>The doctors with an e-mail whose name holds nameFilter.</summary>
        Public Function GetDoctors(ByVal hoCode As String, ByVal nameFilter As String) As DataTable
            ' The title is joined with no space, so 'Dr. ' and 'ALAN GREY' give 'Dr. ALAN GREY',
            ' and a NULL title leaves the name alone. Doctors with a NULL or empty e-mail are left
            ' out.
            Return DataAccess.GetTable("SELECT CONCAT(NVL(DOC_TITLE, ''), DOC_NAME) AS DoctorWithTitle, DO_CODE AS do_Code, DOC_EMAIL FROM DOCTOR" &
                " WHERE HO_CODE = @HoCode AND DOC_NAME LIKE CONCAT('%', @Name, '%') AND NVL(DOC_EMAIL, '') <> '' ORDER BY DOC_NAME",
                New MySqlParameter("@HoCode", hoCode), New MySqlParameter("@Name", nameFilter))
        End Function

        ''' <summary>The nurses with an e-mail whose name holds nameFilter.</summary>
        Public Function GetNurses(ByVal hoCode As String, ByVal nameFilter As String) As DataTable
            ' Matching works as in GetDoctors: any part of the name, and only nurses with an
            ' e-mail.
            Return DataAccess.GetTable("SELECT NR_NAME, NR_ID, NRC_EMAIL FROM NURSE" &
                " WHERE HO_CODE = @HoCode AND NR_NAME LIKE CONCAT('%', @Name, '%') AND NVL(NRC_EMAIL, '') <> '' ORDER BY NR_NAME",
                New MySqlParameter("@HoCode", hoCode), New MySqlParameter("@Name", nameFilter))
        End Function
    End Class
End Namespace
