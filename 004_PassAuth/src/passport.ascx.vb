Imports System.Web.Security

Public Class passport
	Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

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
        ' This cast throws InvalidCastException unless the current identity is a PassportIdentity.
        Dim p As PassportIdentity = CType(Me.Context.User.Identity, PassportIdentity)
        ' The logo markup is written during Load, so it appears before this control's rendered
        ' output.
        Response.Write(p.LogoTag())
	End Sub

End Class
