<%@ Page Language="VB" %>
<%-- Shows "Loading..." while the browser goes on to the page that Page names ({, } and [ stand for ?, & and =). --%>
<!DOCTYPE html>
<html>
<head>
    <title>Loading</title>
    <meta http-equiv="refresh" content="0; url=<%= Server.HtmlEncode(Request.QueryString("Page").Replace("{", "?").Replace("}", "&").Replace("[", "=")) %>" />
</head>
<body>
    Loading...
</body>
</html>
