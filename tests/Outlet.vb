Imports System.IO
Imports System.Xml.Linq
Imports MySqlConnector

''' <summary>An outlet of its own in the database, with a theatre, doctors, a nurse and bookings:
''' an in-patient emergency for a VIP (tomorrow), an out-patient for a VVIP (in two days),
''' one ten days ahead, a visit's further surgery and a booking of another outlet.</summary>
Public Class Outlet
    Public ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Public ReadOnly Code As String = "O" & Tag
    Public ReadOnly HoCode As String = "H" & Tag
    Public ReadOnly DoctorEmail As String = "alan." & Tag.ToLower() & "@hospital.localhost"
    Public ReadOnly PatientBase As Integer = Random.Shared.Next(100000, 999999)
    Public ReadOnly IpBooking, OpBooking, LaterBooking As Long

    Public Sub New()
        Execute("INSERT INTO THEATRE VALUES (@p0, 'Theatre One', @p1, @p2), (@p3, 'Other Theatre', @p4, @p2)", "T" & Tag, Code, HoCode, "X" & Tag, "Y" & Tag)
        Execute("INSERT INTO SURMAST VALUES (@p0, 'APPENDECTOMY'), (@p1, 'KNEE REPLACEMENT')", "A" & Tag, "K" & Tag)
        Execute("INSERT INTO DOCTOR VALUES (@p0, 'Dr. ', 'ALAN GREY', @p4, @p2), (@p1, 'Dr. ', 'BETH O''STONE', 'beth@hospital.localhost', @p2)," &
                " (@p3, NULL, 'GREGORY NOMAIL', NULL, @p2)", "DA" & Tag, "DB" & Tag, HoCode, "DC" & Tag, DoctorEmail)
        Execute("INSERT INTO NURSE VALUES (@p0, 'CLARA O''NEILL', 'clara@hospital.localhost', @p1)", "N" & Tag, HoCode)
        Execute("INSERT INTO PATIENT VALUES (@p0, 'JOHN SMITH', 'M', '1980-05-03', 'VI'), (@p1, 'MARY JONES', 'F', '1990-01-10', 'VV'), (@p2, 'PETER LATE', 'M', '1970-02-02', 'NO')",
                PatientNo(1), PatientNo(2), PatientNo(3))
        Dim tomorrow As Date = Date.Today.AddDays(1).AddHours(9)
        IpBooking = Book(PatientNo(1), "IP" & Tag, "T" & Tag, "A" & Tag, tomorrow, "Y", "Y", "DA", "DB")
        Book(PatientNo(1), "IP" & Tag, "T" & Tag, "K" & Tag, tomorrow, "N", "N", "DA")
        OpBooking = Book(PatientNo(2), Nothing, "T" & Tag, "K" & Tag, tomorrow.AddDays(1), Nothing, "N", "DB")
        LaterBooking = Book(PatientNo(3), "IQ" & Tag, "T" & Tag, "A" & Tag, tomorrow.AddDays(9), "Y", "N", "DA")
        Book(PatientNo(3), "IQ" & Tag, "X" & Tag, "A" & Tag, tomorrow, "Y", "N", "DA")
    End Sub

    Public Function PatientNo(ByVal n As Integer) As String
        Return (PatientBase * 10 + n).ToString("0000000000")
    End Function

    ''' <summary>Books a surgery in theatre, its surgeons named by the start of their codes; gives its TB_SLNO.</summary>
    Public Function Book(ByVal ptNo As String, ByVal ipNo As String, ByVal theatre As String, ByVal surgery As String, ByVal surgeryDate As Date,
                         ByVal primary As String, ByVal emergency As String, ByVal ParamArray surgeons() As String) As Long
        Dim slno As Long = Execute("INSERT INTO THEATBOOK (VSC_SLNOUNIQ, PT_NO, IP_NO, TH_CODE, SR_CODE, DO_CODE, TBD_SURGERYDATE, TBC_PRIMARY, TBC_EMERGENCY, ANC_DESC, ICD_DESC)" &
            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, 'GENERAL', CONCAT('Diagnosis of ', @p1))", "V" & ptNo, ptNo, ipNo, theatre, surgery, surgeons(0) & Tag, surgeryDate, primary, emergency)
        For Each surgeon In surgeons
            Execute("INSERT INTO THEATSURGEON VALUES (@p0, @p1)", slno, surgeon & Tag)
        Next
        Return slno
    End Function

    ''' <summary>Runs the statement with @p0, @p1 ... set to values; gives the id that it inserted.</summary>
    Public Shared Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Long
        Using con As New MySqlConnection(ConnectionString())
            con.Open()
            Using cmd As New MySqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
                Return cmd.LastInsertedId
            End Using
        End Using
    End Function

    ''' <summary>The folder of the project's clone.</summary>
    Public Shared Function Root() As String
        Dim dir As New DirectoryInfo(AppContext.BaseDirectory)
        Do Until File.Exists(Path.Combine(dir.FullName, "src", "web.config"))
            dir = dir.Parent
        Loop
        Return dir.FullName
    End Function

    ''' <summary>The site's own connection string, from src/web.config.</summary>
    Private Shared Function ConnectionString() As String
        Return XDocument.Load(Path.Combine(Root(), "src", "web.config")).Descendants("add").First(Function(e) e.Attribute("name")?.Value = "ConnectionString").Attribute("connectionString").Value
    End Function
End Class
