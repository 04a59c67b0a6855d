Imports Xunit

''' <summary>The booking list, its search, summary filter, date range and refresh, over HTTP against the started site.</summary>
Public Class BookingListTests
    Implements IClassFixture(Of Outlet)

    ''' <summary>
    ''' Every test of the class shares this outlet through the fixture, so the tests only read its
    ''' bookings and never add to it.
    ''' </summary>
    Private ReadOnly _outlet As Outlet
    ''' <summary>
    ''' xUnit builds the class anew for each test, so each test starts with its own signed-in
    ''' visitor.
    ''' </summary>
    Private ReadOnly _browser As New Browser

    Public Sub New(ByVal outlet As Outlet)
        _outlet = outlet
        ' Signing in ends on the booking list, so a test can post back without loading the list
        ' first.
        _browser.SignIn(outlet.Code, outlet.HoCode)
    End Sub

    ''' <summary>
    ''' The date is written as the page's date fields carry it: day, month, year.
    ''' </summary>
    Private Shared Function DateText(ByVal days As Integer) As String
        Return Date.Today.AddDays(days).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub NoSessionSendsToSignIn()
        Dim stranger As New Browser
        stranger.GetPage(Browser.ListUrl)
        Assert.EndsWith("/Login.aspx", stranger.Url)
    End Sub

    <Fact>
    Public Sub ListsOutletsPrimaryBookingsFromTodayToAWeekWithCounts()
        Assert.EndsWith("/Theatre/TheatreBookingList.aspx", _browser.Url)
        ' The default list holds only primary bookings from today to a week ahead, in surgery-date
        ' order. The non-primary booking, the one ten days ahead and the other outlet's booking
        ' stay out.
        Assert.Equal({_outlet.IpBooking, _outlet.OpBooking}, _browser.Bookings())
        ' Surgeons go on separate lines and the apostrophe is HTML-encoded.
        Assert.Contains("ALAN GREY<br />BETH O&#39;STONE</span>", _browser.Html)
        Assert.Contains("DrawDTCntrls('" & DateText(0) & "', '" & DateText(7) & "');", _browser.Html)
        ' The IP booking is the VIP emergency and the OP booking is the VVIP, so each box except
        ' the total counts one of the two.
        Assert.Equal({2, 1, 1, 1, 1, 1}, {"divtotReq", "divipreq", "divopreq", "divVipreq", "divVvipReq", "divEmerg"}.Select(AddressOf _browser.Count))
    End Sub

    <Fact>
    Public Sub SearchesByEachField()
        ' Each search pairs its field values with the one booking it should find. The PW search
        ' sends the patient number without its leading zeros.
        Dim searches = {
            ({"txtID", "IP" & _outlet.Tag}, _outlet.IpBooking),
            ({"cmbWiseSelection", "PW", "txtID", CStr(_outlet.PatientBase * 10 + 2)}, _outlet.OpBooking),
            ({"txtPtName", "mary"}, _outlet.OpBooking),
            ({"txtSurgon", "grey"}, _outlet.IpBooking),
            ({"txtSurgery", "append"}, _outlet.IpBooking)}
        For Each search In searches
            ' Reloading the page clears the fields of the previous search.
            _browser.GetPage(Browser.ListUrl)
            _browser.PostBack("btnshow", Browser.Fields(search.Item1))
            Assert.Equal({search.Item2}, _browser.Bookings())
            Assert.Contains("formatPtno();", _browser.Html)
        Next
    End Sub

    <Fact>
    Public Sub SummaryFilterNarrowsTheListAndMarksItsBox()
        _browser.PostBack("btnshow", Browser.Fields("hidfilter", "IPNO is NULL"))
        Assert.Equal({_outlet.OpBooking}, _browser.Bookings())
        Assert.Contains("$('div[id*=divopreq]').parent().find('.SummaryNote').css('background-color','orange');", _browser.Html)
        ' The boxes still count the whole range, not just the filtered rows.
        Assert.Equal({2, 1, 1, 1, 1, 1}, {"divtotReq", "divipreq", "divopreq", "divVipreq", "divVvipReq", "divEmerg"}.Select(AddressOf _browser.Count))
        _browser.PostBack("btnshow", Browser.Fields("hidfilter", "PTC_PTTYPE='VV'"))
        Assert.Equal({_outlet.OpBooking}, _browser.Bookings())
        Assert.Contains("$('div[id*=divVvipReq]')", _browser.Html)
    End Sub

    <Fact>
    Public Sub DateRangeListsItsBookingsAndWarnsOfBadDates()
        ' The span from nine to eleven days ahead holds only the booking ten days ahead.
        _browser.PostBack("btnshow", Browser.Fields("hidFRMdt", DateText(9), "hidTOdt", DateText(11)))
        Assert.Equal({_outlet.LaterBooking}, _browser.Bookings())
        Assert.Contains("DrawDTCntrls('" & DateText(9) & "', '" & DateText(11) & "');", _browser.Html)

        _browser.PostBack("btnshow", Browser.Fields("hidFRMdt", "32/01/2026"))
        Assert.Contains("ShowError('Warning','Invalid from date');", _browser.Html)
        _browser.PostBack("btnshow", Browser.Fields("hidFRMdt", DateText(5), "hidTOdt", DateText(4)))
        Assert.Contains("ShowError('Warning','To date should be greater than or equal to from date');", _browser.Html)
    End Sub

    <Fact>
    Public Sub RefreshShowsNewBookings()
        ' This test gets an outlet of its own, so the booking added here leaves the shared
        ' outlet's list unchanged.
        Dim own As New Outlet, browser As New Browser
        browser.SignIn(own.Code, own.HoCode)
        Dim added As Long = own.Book(own.PatientNo(2), Nothing, "T" & own.Tag, "A" & own.Tag, Date.Today.AddDays(3), "Y", "N", "DB")
        browser.PostBack("btnRefreshs")
        ' The added booking is three days ahead, so it sorts after the other two.
        Assert.Equal({own.IpBooking, own.OpBooking, added}, browser.Bookings())
    End Sub

    <Fact>
    Public Sub PatientNoConvertPadsToTenCharacters()
        ' The spaces around the number are dropped before it is padded to ten characters.
        Assert.Equal("0000012345", _browser.PageMethod("PatientNoConvert", "{""Ptno"":"" 12345 ""}"))
    End Sub
End Class
