<%@ Page Language="VB" %>
<%-- Stand-in for the larger program's sign-in page, which is not part of this project: it takes the codes as they
     are typed, checks no password, puts them into the session and goes on to the theatre booking list.
     The start script links it into the site as ~/Login.aspx, so that it runs in the same application. --%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("UserCode") = Request.Form("UserCode")
            Session("OutletCode") = Request.Form("OutletCode")
            Session("HoCode") = Request.Form("HoCode")
            Response.Redirect("~/Theatre/TheatreBookingList.aspx")
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head>
    <title>Sign in</title>
</head>
<body>
    <form method="post" action="Login.aspx">
        User code <input type="text" name="UserCode" />
        Outlet code <input type="text" name="OutletCode" />
        Head office code <input type="text" name="HoCode" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
