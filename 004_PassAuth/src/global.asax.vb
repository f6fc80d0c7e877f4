Partial Public Class [Global]
	Inherits System.Web.HttpApplication

	''' <summary>
	''' The handlers below are all empty and store nothing in Application or Session.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
		' Fires when the application is started
	End Sub

	Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
		' Fires when the session is started
	End Sub

	Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
		' Fires at the beginning of each request
	End Sub

	''' <summary>
	''' Nothing is assigned here, so Context.User keeps the identity ASP.NET set before this
	''' event.
	''' </summary>
	Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
		' Fires upon attempting to authenticate the use
	End Sub

	Sub Application_Error(ByVal sender As Object, ByVal e As EventArgs)
		' Fires when an error occurs
	End Sub

	Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
		' Fires when the session ends
	End Sub

	Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
		' Fires when the application ends
	End Sub

End Class
