Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Security

Public Class WebForm1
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


    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        'Validate the user against a SQL Server database
        Dim conn As New SqlConnection _
              (System.Configuration.ConfigurationManager.ConnectionStrings("FormAuthUsers").ConnectionString)
        Dim comm As New SqlCommand("FindUser", conn)

        Try
            conn.Open()
        Catch ex As SqlException
            Response.Write(ex.Message)
            Return
        End Try

        comm.CommandType = CommandType.StoredProcedure

        Dim Name As New SqlParameter("@Name", SqlDbType.VarChar, 50)
        Name.Value = txtName.Text
        comm.Parameters.Add(Name)

        Dim Pass As New SqlParameter("@Password", SqlDbType.VarChar, 50)
        Pass.Value = txtPassword.Text
        comm.Parameters.Add(Pass)

        Dim returnValue As Integer
        Try
            returnValue = CType(comm.ExecuteScalar(), Integer)
        Finally
            conn.Close()
        End Try

        If returnValue > 0 Then
            FormsAuthentication.RedirectFromLoginPage(txtName.Text, False)
        Else
            lbl.Visible = True
        End If
    End Sub

End Class
