' Each class starts its own 002_FormAuthWithDB, and with it the SQL Server stand-in on port 1433,
' so the two run one after the other.

Public Class FormAuthWithDBSite
	Inherits Site

	Public Sub New()
		' Port 8082 keeps this fixture apart from the no-server fixture, which starts the same
		' part on 8085; the base constructor returns only once the URL answers with something
		' other than 502.
		MyBase.New("002_FormAuthWithDB", 8082)
	End Sub
End Class

<Collection("FormAuthWithDB")>
Public Class FormAuthWithDBTests
	Inherits SignInTests
	Implements IClassFixture(Of FormAuthWithDBSite)

	Public Sub New(site As FormAuthWithDBSite)
		MyBase.New(site)
	End Sub

	<Fact>
	Public Sub DefaultHtmlEncodesName()
		Dim visitor As New Browser(site)
		visitor.Login("Tom & Jerry", "cheese")
		' The raw ampersand in the name must come back as &amp;, so a greeting written without
		' HTML encoding fails this Contains check.
		Assert.Contains("<h2><i>Hello Tom &amp; Jerry</i></h2>", Browser.Text(visitor.Get("default.aspx")))
	End Sub
End Class

Public Class FormAuthWithDBNoServerSite
	Inherits Site

	Public Sub New()
		MyBase.New("002_FormAuthWithDB", 8085)
	End Sub
End Class

<Collection("FormAuthWithDB")>
Public Class FormAuthWithDBNoServerTests
	Implements IClassFixture(Of FormAuthWithDBNoServerSite)

	Private ReadOnly site As Site

	Public Sub New(site As FormAuthWithDBNoServerSite)
		Me.site = site
	End Sub

	<Fact>
	Public Sub LoginWritesSqlErrorWhenNoServerAnswers()
		' The stub is ended after the fixture has already started the site, so the login that
		' follows finds nothing answering on port 1433.
		Process.Start("pkill", "-f SqlServerStub.exe").WaitForExit()
		Dim visitor As New Browser(site)
		Dim page = Browser.Text(visitor.Login("alice", "wonderland"))
		' The error must be written ahead of the page markup; if "<html>" is missing, IndexOf
		' gives -1 and Substring throws, which also fails the test.
		Assert.NotEmpty(page.Substring(0, page.IndexOf("<html>")).Trim())
		' No rejection label means the database failure is not reported as a wrong name or
		' password.
		Assert.DoesNotContain("<span id=""lbl"">", page)
		Assert.False(visitor.SignedIn())
	End Sub
End Class
