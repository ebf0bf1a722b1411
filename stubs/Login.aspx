<%@ Page Language="vb" %>
<%-- Stand-in for the sign-in of the larger program, which this project does not hold: no password and no user table.
     It stores the user code, hospital code and IP counter in the session and goes back to the page it came from. --%>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Request.HttpMethod = "POST" Then
            Session("UserCode") = Request.Form("UserCode")
            Session("HoCode") = Request.Form("HoCode")
            Session("IpCounter") = Request.Form("IpCounter")
            Dim returnUrl As String = Request.QueryString("ReturnUrl")
            Response.Redirect(If(String.IsNullOrEmpty(returnUrl), "~/IP_OPBillsTransfer.aspx", returnUrl))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<body>
    <form method="post">
        User code <input name="UserCode" /> Hospital code <input name="HoCode" /> IP counter <input name="IpCounter" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
