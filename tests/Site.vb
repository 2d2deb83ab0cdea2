Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A page as the site answered it: the status, where a redirect points, and the body.
Public Class Answer
    Public Status As Integer, Location As String, Body As String
End Class

' Drives the running site (./run.sh start) as a browser would: signs in through the sign-in stand-in,
' opens pages and posts their forms with the view state and the values of every field.
Public Class Site
    Public Const Root As String = "http://127.0.0.1:8080"
    Private ReadOnly Cookies As New CookieContainer

    Public Shared Function SignIn(ByVal UserName As String) As Site
        Dim Browser As New Site
        Browser.Submit("/stubs/SignIn.aspx", "", "", "txtUserName=" & UserName, "btnSignIn=Sign in")
        Return Browser
    End Function

    Public ReadOnly Property SessionId As String
        Get
            Return Cookies.GetCookies(New Uri(Root))("ASP.NET_SessionId").Value
        End Get
    End Property

    ' GET, following redirects unless Follow is False.
    Public Function Open(ByVal Path As String, Optional ByVal Follow As Boolean = True) As Answer
        Return Send(Path, Nothing, Follow)
    End Function

    ' Opens Path, then posts its form as changed by Fields ("name=value") with __EVENTTARGET and __EVENTARGUMENT.
    Public Function Submit(ByVal Path As String, ByVal Target As String, ByVal Argument As String, ByVal ParamArray Fields() As String) As Answer
        Return Post(Path, Open(Path).Body, Target, Argument, True, Fields)
    End Function

    Public Function Post(ByVal Path As String, ByVal Form As String, ByVal Target As String, ByVal Argument As String, ByVal Follow As Boolean, ByVal ParamArray Fields() As String) As Answer
        Dim Values As New Dictionary(Of String, String)
        For Each Input As Match In Regex.Matches(Form, "<input (?=[^>]*type=""(?:hidden|text)"")[^>]*>")
            Values(Attribute(Input.Value, "name")) = WebUtility.HtmlDecode(Attribute(Input.Value, "value"))
        Next
        For Each List As Match In Regex.Matches(Form, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim Selected As Match = Regex.Match(List.Groups(2).Value, "<option[^>]*selected[^>]*>")
            If Not Selected.Success Then Selected = Regex.Match(List.Groups(2).Value, "<option[^>]*>")
            If Selected.Success Then Values(List.Groups(1).Value) = Attribute(Selected.Value, "value")
        Next
        Values("__EVENTTARGET") = Target
        Values("__EVENTARGUMENT") = Argument
        For Each Field As String In Fields
            Values(Field.Substring(0, Field.IndexOf("="c))) = Field.Substring(Field.IndexOf("="c) + 1)
        Next
        Dim Body As New List(Of String)
        For Each Pair As KeyValuePair(Of String, String) In Values
            Body.Add(Uri.EscapeDataString(Pair.Key) & "=" & Uri.EscapeDataString(Pair.Value))
        Next
        Return Send(Path, String.Join("&", Body), Follow)
    End Function

    Private Shared Function Attribute(ByVal Tag As String, ByVal Name As String) As String
        Return Regex.Match(Tag, "\b" & Name & "=""([^""]*)""").Groups(1).Value
    End Function

    Private Function Send(ByVal Path As String, ByVal Body As String, ByVal Follow As Boolean) As Answer
        Dim Request As HttpWebRequest = CType(WebRequest.Create(New Uri(New Uri(Root), Path)), HttpWebRequest)
        Request.CookieContainer = Cookies
        Request.AllowAutoRedirect = False
        If Body IsNot Nothing Then
            Request.Method = "POST"
            Request.ContentType = "application/x-www-form-urlencoded"
            Using Writer As New StreamWriter(Request.GetRequestStream())
                Writer.Write(Body)
            End Using
        End If
        Dim Response As HttpWebResponse
        Try
            Response = CType(Request.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Response = CType(ex.Response, HttpWebResponse)
        End Try
        Dim Result As New Answer With {.Status = CInt(Response.StatusCode), .Location = Response.Headers("Location")}
        Using Reader As New StreamReader(Response.GetResponseStream())
            Result.Body = Reader.ReadToEnd()
        End Using
        Response.Close()
        If Follow AndAlso Result.Location IsNot Nothing Then Return Send(New Uri(Request.RequestUri, Result.Location).PathAndQuery, Nothing, True)
        Return Result
    End Function
End Class

' The site's database, for the rows that parts of the program not here would make.
Public Module Db
    Public Function Scalar(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
        Using Connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("eBioServer").ConnectionString)
            Connection.Open()
            Dim Command As New NpgsqlCommand(Sql, Connection)
            For Index As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("p" & Index, Values(Index))
            Next
            Return Command.ExecuteScalar()
        End Using
    End Function

    ' Adds a user with these permissions (comma separated) and location filter; gives the user's name.
    Public Function AddUser(ByVal Permissions As String, Optional ByVal Location As String = "") As String
        Dim Name As String = Unique("user")
        Scalar("INSERT INTO users (username, permissions, location) VALUES (@p0, @p1, @p2)", Name, Permissions, Location)
        Return Name
    End Function

    ' A name no earlier run has used.
    Public Function Unique(ByVal Prefix As String) As String
        Return Prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function
End Module
