Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

''' <summary>A visitor of the running site: keeps its cookies and the last page, and posts the page back as its scripts do.</summary>
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080"
    Public Const ListUrl As String = Site & "/Theatre/TheatreBookingList.aspx"
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Public Property Html As String
    Public Property Url As String

    Public Function GetPage(ByVal address As String) As String
        Return Take(_client.GetAsync(address).Result)
    End Function

    ''' <summary>Signs in through the stand-in sign-in page, which goes on to the booking list.</summary>
    Public Sub SignIn(ByVal outletCode As String, ByVal hoCode As String)
        Take(_client.PostAsync(Site & "/Login.aspx", New FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"UserCode", "TESTER"}, {"OutletCode", outletCode}, {"HoCode", hoCode}})).Result)
    End Sub

    ''' <summary>Posts the form back as a browser does, with target (the end of a control's name) as __EVENTTARGET
    ''' and fields, named by the end of their names, set to the values given.</summary>
    Public Function PostBack(ByVal target As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As String
        Dim form As New Dictionary(Of String, String)
        Dim names As New List(Of String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim a = Attributes(input.Value)
            If Not a.ContainsKey("name") Then Continue For
            names.Add(a("name"))
            Dim type As String = If(a.ContainsKey("type"), a("type"), "text")
            If type = "button" OrElse type = "submit" OrElse (type = "checkbox" AndAlso Not a.ContainsKey("checked")) Then Continue For
            form(a("name")) = If(a.ContainsKey("value"), a("value"), "on")
        Next
        For Each sel As Match In Regex.Matches(Html, "<select\b[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim options = Regex.Matches(sel.Groups(2).Value, "<option\b[^>]*>").Cast(Of Match)().ToList()
            Dim chosen = If(options.FirstOrDefault(Function(o) o.Value.Contains("selected")), options(0))
            form(sel.Groups(1).Value) = Attributes(chosen.Value)("value")
            names.Add(sel.Groups(1).Value)
        Next
        form("__EVENTTARGET") = names.First(Function(n) n.EndsWith("$" & target))
        If fields IsNot Nothing Then
            For Each f In fields
                form(names.First(Function(n) n.EndsWith("$" & f.Key))) = f.Value
            Next
        End If
        Return Take(_client.PostAsync(Url, New FormUrlEncodedContent(form)).Result)
    End Function

    ''' <summary>Form fields from pairs of names and values.</summary>
    Public Shared Function Fields(ByVal ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            d(pairs(i)) = pairs(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Calls a page method of the booking list as the page's scripts do.</summary>
    Public Function PageMethod(ByVal method As String, ByVal json As String) As String
        Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")
        Return Text.Json.JsonDocument.Parse(_client.PostAsync(ListUrl & "/" & method, content).Result.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").GetString()
    End Function

    ''' <summary>The TB_SLNO of each booking listed.</summary>
    Public Function Bookings() As List(Of Long)
        Return Regex.Matches(Html, "<input\b[^>]*hidTBSlno[^>]*>").Cast(Of Match)().Select(Function(m) CLng(Attributes(m.Value)("value"))).ToList()
    End Function

    ''' <summary>The number in the summary box or count whose id ends in id.</summary>
    Public Function Count(ByVal id As String) As Integer
        Return CInt(Regex.Match(Html, "id=""[^""]*_" & id & """[^>]*>(\d+)<").Groups(1).Value)
    End Function

    Private Function Take(ByVal response As HttpResponseMessage) As String
        Url = response.RequestMessage.RequestUri.ToString()
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Private Shared Function Attributes(ByVal tag As String) As Dictionary(Of String, String)
        Return Regex.Matches(tag, "([\w-]+)=""([^""]*)""").Cast(Of Match)().GroupBy(Function(m) m.Groups(1).Value.ToLower()).
            ToDictionary(Function(g) g.Key, Function(g) WebUtility.HtmlDecode(g.First().Groups(2).Value))
    End Function
End Class
