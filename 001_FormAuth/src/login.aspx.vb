Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Public Class WebForm1
	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
		Dim uname As String
		Dim upword As String

		Dim xmlDoc As New XmlDocument
		xmlDoc.XmlResolver = Nothing
		xmlDoc.Load(Server.MapPath("users.xml"))

		Dim reader As New XmlNodeReader(xmlDoc.Item("users"))
		Dim nameMatched As Boolean = False

		While (reader.Read())
			If (reader.Name = "name" And reader.NodeType = XmlNodeType.Element) Then
				uname = reader.ReadString()
				nameMatched = (uname = txtName.Text)

			ElseIf (reader.Name = "password" And reader.NodeType = XmlNodeType.Element) Then
				upword = reader.ReadString()
				If nameMatched AndAlso upword = txtPassword.Text Then
					FormsAuthentication.RedirectFromLoginPage(txtName.Text, True)
				End If
				nameMatched = False

			End If
		End While

		lbl.Visible = True

	End Sub

End Class
