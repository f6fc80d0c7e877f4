''' <summary>A part started with start.sh on a port of its own, as a new user starts it; stopped when disposed.</summary>
Public MustInherit Class Site
	Implements IDisposable

	Public ReadOnly Url As String
	Private ReadOnly start As Process

	Protected Sub New(part As String, port As Integer)
		Dim root = AppContext.BaseDirectory
		Do Until IO.File.Exists(IO.Path.Combine(root, "start.sh"))
			root = IO.Path.GetDirectoryName(root.TrimEnd("/"c))
		Loop
		start = Process.Start(IO.Path.Combine(root, "start.sh"), $"{part} {port}")
		Url = $"http://127.0.0.1:{port}/"
		Using client As New HttpClient()
			For i = 1 To 180
				Try
					If client.GetAsync(Url).Result.StatusCode <> HttpStatusCode.BadGateway Then Return
				Catch ex As AggregateException
				End Try
				Threading.Thread.Sleep(1000)
			Next
		End Using
		Dispose()
		Throw New TimeoutException(part & " did not start")
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Process.Start("kill", start.Id.ToString()).WaitForExit()
		start.WaitForExit()
	End Sub
End Class

''' <summary>A visitor's browser: keeps cookies, follows no redirect, posts a form back with its hidden fields.</summary>
Public Class Browser
	Private ReadOnly url As String
	Private ReadOnly cookies As New CookieContainer()
	Private ReadOnly client As HttpClient

	Public Sub New(site As Site)
		url = site.Url
		client = New HttpClient(New HttpClientHandler With {.CookieContainer = cookies, .AllowAutoRedirect = False})
	End Sub

	Public Function [Get](page As String) As HttpResponseMessage
		Return client.GetAsync(url & page).Result
	End Function

	''' <summary>Fills in login.aspx as a visitor does and clicks btnLogin.</summary>
	Public Function Login(name As String, password As String) As HttpResponseMessage
		Dim fields = Regex.Matches(Text([Get]("login.aspx")), "type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""").
			ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
		fields("txtName") = name
		fields("txtPassword") = password
		fields("btnLogin") = "Login"
		Return client.PostAsync(url & "login.aspx", New FormUrlEncodedContent(fields)).Result
	End Function

	''' <summary>Whether the browser holds a Forms authentication ticket.</summary>
	Public Function SignedIn() As Boolean
		Return cookies.GetCookies(New Uri(url)).Any(Function(c) c.Name.EndsWith("AUTH") AndAlso c.Value <> "")
	End Function

	Public Shared Function Text(response As HttpResponseMessage) As String
		Return response.Content.ReadAsStringAsync().Result
	End Function

	Public Shared Function RedirectedTo(response As HttpResponseMessage) As String
		Return response.Headers.Location?.OriginalString
	End Function
End Class
