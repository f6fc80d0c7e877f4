Imports System.Web
Imports System.Web.Security

Public Class _default
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Put user code to initialize the page here
		If HttpContext.Current.User.Identity.Name = "" Then
			Response.Redirect("login.aspx")

		Else
			Response.Write("<h2><i>Hello " & HttpUtility.HtmlEncode(HttpContext.Current.User.Identity.Name) & "</i></h2>")
		End If

	End Sub

	Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
		FormsAuthentication.SignOut()
	End Sub


End Class
