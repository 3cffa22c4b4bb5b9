<%@ Page Language="VB" %>
<%-- Stand-in for the hospital system's sign-in: keeps the user name and hospital code in the session and returns. It checks nothing else. --%>
<script runat="server">
    Sub Page_Load()
        If Request.HttpMethod = "POST" Then
            Session("UserName") = Request.Form("UserName")
            Session("HoCode") = Request.Form("HoCode")
            Response.Redirect(If(Request.QueryString("ReturnUrl"), FormsAuthentication.DefaultUrl))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="post">
        <input name="UserName" placeholder="User name" required />
        <input name="HoCode" placeholder="Hospital code" required />
        <input type="submit" id="btnSignIn" value="Sign in" />
    </form>
</body>
</html>
