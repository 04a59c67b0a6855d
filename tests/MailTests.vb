Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Mailing and printing the ticked bookings, and finding a doctor or nurse to mail to.</summary>
Public Class MailTests
    Implements IClassFixture(Of Outlet)

    Private ReadOnly _outlet As Outlet
    Private ReadOnly _browser As New Browser

    Public Sub New(ByVal outlet As Outlet)
        _outlet = outlet
        _browser.SignIn(outlet.Code, outlet.HoCode)
    End Sub

    ''' <summary>The messages that the SMTP server of the start script has printed, each its headers and its decoded body.</summary>
    Private Shared Function Messages() As String()
        ' Reads the whole log of the start script's SMTP server, so the log also holds messages
        ' from earlier tests. Each match is a header block plus a base64 body, decoded as UTF-8.
        Return Regex.Matches(File.ReadAllText(Path.Combine(Outlet.Root(), ".run", "smtp.log")), "MESSAGE FOLLOWS -+\n(.*?)\n\n(.*?)\n-+ END MESSAGE", RegexOptions.Singleline).
            Select(Function(m) m.Groups(1).Value & Text.Encoding.UTF8.GetString(Convert.FromBase64String(m.Groups(2).Value))).ToArray()
    End Function

    Private Shared Function LoadAjax(ByVal browser As Browser, ByVal who As String, ByVal filter As String) As String
        ' Who is D for doctors or N for nurses, and sFilter is matched against the name.
        Return browser.PageMethod("LoadAjax", "{""paramData"":{""Type"":""Desig"",""Who"":""" & who & """,""sFilter"":""" & filter & """}}")
    End Function

    Private Shared Function BothRowsTicked() As Dictionary(Of String, String)
        ' ctl01 and ctl02 end the names of the check boxes in the first two rows, which are the IP
        ' and the OP booking in list order.
        Return Browser.Fields("ctl01$chkRoWSelect", "on", "ctl02$chkRoWSelect", "on")
    End Function

    <Fact>
    Public Sub MailsTheTickedBookingsToTheChosenDoctor()
        ' Takes the name, code and e-mail from the first doctor link found for grey, and sets them
        ' in the hidden fields as the page's pick would.
        Dim pick = Regex.Match(LoadAjax(_browser, "D", "grey"), "InsertNurseORDoctors\('([^']*)','([^']*)','([^']*)'\)")
        Dim fields = BothRowsTicked()
        fields("hidDesigDesc") = pick.Groups(1).Value
        fields("hidDesigCode") = pick.Groups(2).Value
        fields("hidEmail") = pick.Groups(3).Value
        _browser.PostBack("btnMail", fields)
        Assert.Contains("ShowError('Info','Mail has been sent');", _browser.Html)
        ' The address carries the outlet's tag, so exactly one message in the log goes to it.
        Dim message As String = Assert.Single(Messages().Where(Function(m) m.Contains("To: " & _outlet.DoctorEmail)))
        For Each expected In {_outlet.PatientNo(1), _outlet.PatientNo(2), "General Hospital", "1 Hospital Road", "Dr. Alan Grey"}
            Assert.Contains(expected, message)
        Next
    End Sub

    <Fact>
    Public Sub MailWithNoAddressFailsAndSendsNothing()
        ' No hidEmail is sent, so the mail must fail and the log must not grow.
        Dim before As Integer = Messages().Length
        _browser.PostBack("btnMail", BothRowsTicked())
        Assert.Contains("ShowError('Error','Failed to send mail');", _browser.Html)
        Assert.Equal(before, Messages().Length)
    End Sub

    <Fact>
    Public Sub MailOrPrintWithNothingTickedAsksForABooking()
        For Each button In {"btnMail", "btnPrint"}
            _browser.GetPage(Browser.ListUrl)
            ' An address is given, so only the empty selection can cause the warning.
            _browser.PostBack(button, Browser.Fields("hidEmail", _outlet.DoctorEmail))
            Assert.Contains("ShowError('Warning','Select a booking');", _browser.Html)
        Next
    End Sub

    <Fact>
    Public Sub PrintSendsTheTickedBookingsToPrintIt()
        _browser.PostBack("btnPrint", BothRowsTicked())
        ' The ticked booking numbers come in row order, each followed by a comma.
        Assert.Contains("printIt('" & _outlet.IpBooking & "," & _outlet.OpBooking & ",');", _browser.Html)
    End Sub

    <Fact>
    Public Sub LoadAjaxListsPeopleWithAnEmailWhoseNameHoldsTheFilter()
        Dim doctors As String = LoadAjax(_browser, "D", "gre")
        Assert.Contains("InsertNurseORDoctors('Dr. Alan Grey','DA" & _outlet.Tag & "','" & _outlet.DoctorEmail & "');", doctors)
        ' GREGORY NOMAIL matches gre but has no e-mail, so it is left out.
        Assert.DoesNotContain("Nomail", doctors)
        Assert.Contains("InsertNurseORDoctors('CLARA O\u0027NEILL','N" & _outlet.Tag & "','clara@hospital.localhost');"">CLARA <span style='color:red'>o&#39;n</span>EILL</a>", LoadAjax(_browser, "N", "o'n"))
        Assert.Contains("No Data Found", LoadAjax(_browser, "D", "nobody"))
        ' A new visitor has no session.
        Assert.Contains("Session Expired", LoadAjax(New Browser, "D", "gre"))
    End Sub
End Class
