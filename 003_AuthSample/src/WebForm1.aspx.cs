namespace AuthSample
{
	using System;
	using System.Web.UI;

	public class WebForm1 : System.Web.UI.Page
	{
        private object designerPlaceholderDeclaration;

        public WebForm1()
        {
            // Handlers are wired here rather than by name, so Page_Init always runs before
            // Page_Load.
            Init += new EventHandler(Page_Init);
            Load += new EventHandler(Page_Load);
        }

        /// <summary>
        ///Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()

        {    

        }

		private void Page_Init(object sender, EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			// Do not remove it.
			//
			InitializeComponent();
		}
	

		private void Page_Load(object sender, System.EventArgs e)
		{
			// For an anonymous visitor, Name is empty and IsAuthenticated is False. IsInRole
			// matches the group name exactly as written, so it must equal the administrators group
			// name in the server's language.
			Response.Write("<p><b>Name:</b> " + System.Web.HttpContext.Current.User.Identity.Name + "</p>" +
						   "<p><b>Authentication type:</b> " + System.Web.HttpContext.Current.User.Identity.AuthenticationType.ToString() + "</p>" +
						   "<p><b>Is authenticated:</b> " + System.Web.HttpContext.Current.User.Identity.IsAuthenticated.ToString() + "</p>" +
						   "<p><b>Is admin:</b> " + System.Web.HttpContext.Current.User.IsInRole("Администраторы").ToString() + "</p>");
		}

	}
}
