/*
 * Defines the ASP.NET application class. Its constructor creates a component container, and its
 * request, session and application event handlers are all left empty, so the runtime's default
 * processing applies.
 */
namespace AuthSample
{
	using System;
	using System.ComponentModel;
	using System.Web;
	using System.Web.SessionState;

	public class Global : System.Web.HttpApplication
	{
        /// <summary>
        ///Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public Global()
        {
            // Runs the designer setup so that components holds a new Container before any event
            // handler runs.
            InitializeComponent();
        }

        #region Component Designer generated code
        
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {    
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        public void Application_Start(Object sender, EventArgs e)
        {

        }

        public void Session_Start(Object sender, EventArgs e)
        {

        }

        public void Application_BeginRequest(Object sender, EventArgs e)
        {

        }
 
        /// <summary>
        /// Bound by name to the AuthenticateRequest event. With an empty body, the user identity is
        /// left as earlier modules set it.
        /// </summary>
        public void Application_AuthenticateRequest(Object sender, EventArgs e)
        {
        }

        public void Application_Error(Object sender, EventArgs e)
        {

        }


        public void Session_End(Object sender, EventArgs e)
        {

        }

        public void Application_End(Object sender, EventArgs e)
        {

        }
		
	}
}
