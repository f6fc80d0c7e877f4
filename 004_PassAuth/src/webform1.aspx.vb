Imports System.Web.Security

Public Class WebForm1
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

''' <summary>
''' Each field name must match a control ID in the markup, or the field stays Nothing.
''' </summary>
Protected WithEvents lbl As System.Web.UI.WebControls.Label
Protected WithEvents lblLogin As System.Web.UI.WebControls.Label
Protected WithEvents lblPUID As System.Web.UI.WebControls.Label
Protected WithEvents lblFName As System.Web.UI.WebControls.Label
Protected WithEvents lblLName As System.Web.UI.WebControls.Label
Protected WithEvents lblEmail As System.Web.UI.WebControls.Label

'This call is required by the Web Form Designer.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

End Sub

Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
	'CODEGEN: This method call is required by the Web Form Designer
	'Do not modify it using the code editor.
	InitializeComponent()
End Sub

#End Region

Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

	'You can require the user to login on your page just by checking User.Identity.IsAuthenticated
	If User.Identity.IsAuthenticated Then

		' if the user is logged in we will get her / his passport profile attributes
		Dim passport As PassportIdentity = CType(User.Identity, PassportIdentity)

		' and finally put the desired attributes values onto the page
		lbl.Visible = True
		' For a PassportIdentity, Name is the unique account ID.
		lblPUID.Text = User.Identity.Name
		' Attribute names are passed as strings, so a misspelling fails only at run time.
		lblFName.Text = passport("Firstname")
		lblLName.Text = passport("Lastname")
		lblEmail.Text = passport("PreferredEmail")

		' Both branches set every visibility, so the markup defaults never decide what shows.
		lblLogin.Visible = False

	Else
		lblLogin.Visible = True
		lbl.Visible = False
	End If

End Sub

End Class
