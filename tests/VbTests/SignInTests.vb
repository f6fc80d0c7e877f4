''' <summary>The jobs that 001_FormAuth and 002_FormAuthWithDB share: both hold alice/wonderland and bob/builder.</summary>
Public MustInherit Class SignInTests
	Protected ReadOnly site As Site

	Protected Sub New(site As Site)
		Me.site = site
	End Sub

	<Fact>
	Public Sub LoginSignsInKnownUserAndRedirectsToDefault()
		Dim visitor As New Browser(site)
		Dim response = visitor.Login("bob", "builder")
		' Browser follows no redirect, so the 302 itself arrives here and its Location header is
		' checked.
		Assert.Equal(HttpStatusCode.Found, response.StatusCode)
		Assert.Equal("/default.aspx", Browser.RedirectedTo(response))
		Assert.True(visitor.SignedIn())
	End Sub

	<Theory>
	<InlineData("alice", "builder")>
	<InlineData("carol", "wonderland")>
	<InlineData("", "")>
	Public Sub LoginRejectsWrongPasswordUnknownNameAndEmptyFields(name As String, password As String)
		Dim visitor As New Browser(site)
		Dim response = visitor.Login(name, password)
		' A rejected login comes back as the login page again with status 200, carrying the lbl
		' span.
		Assert.Equal(HttpStatusCode.OK, response.StatusCode)
		Assert.Contains("<span id=""lbl"">", Browser.Text(response))
		Assert.False(visitor.SignedIn())
	End Sub

	<Fact>
	Public Sub DefaultGreetsSignedInVisitorOnceAndSendsOthersToLogin()
		Dim visitor As New Browser(site)
		' A visitor who has not signed in is sent to the login page.
		Assert.Equal("/login.aspx", Browser.RedirectedTo(visitor.Get("default.aspx")))
		visitor.Login("alice", "wonderland")
		Assert.Contains("<h2><i>Hello alice</i></h2>", Browser.Text(visitor.Get("default.aspx")))
		' The same visitor, still holding its cookies, is sent back to login on the next visit, so
		' one sign-in buys one greeting.
		Assert.Equal("/login.aspx", Browser.RedirectedTo(visitor.Get("default.aspx")))
	End Sub
End Class

Public Class FormAuthSite
	Inherits Site

	Public Sub New()
		' Port 8081 keeps this part apart from the 002_FormAuthWithDB fixtures on 8082 and 8085.
		MyBase.New("001_FormAuth", 8081)
	End Sub
End Class

Public Class FormAuthTests
	Inherits SignInTests
	Implements IClassFixture(Of FormAuthSite)

	Public Sub New(site As FormAuthSite)
		MyBase.New(site)
	End Sub
End Class
