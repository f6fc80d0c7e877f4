// Stand-in for the Windows sign-in that IIS does, which this host lacks (Mono leaves
// WindowsAuthenticationModule unimplemented). Built into a site's bin/, this module registers
// itself at application start; a request that carries HTTP Basic credentials is signed in as a
// WindowsIdentity of that account name, which Mono maps to the local account and its groups.
// No password is checked, as the sign-in it stands for isn't here; without credentials the
// visitor stays anonymous.
// Build: mcs -t:library -r:System.Web -out:SITE/bin/WindowsAuthStub.dll WindowsAuthStub.cs
using System;
using System.Security.Principal;
using System.Text;
using System.Web;

[assembly: PreApplicationStartMethod(typeof(WindowsAuthStub), "Start")]

public class WindowsAuthStub : IHttpModule
{
	public static void Start()
	{
		HttpApplication.RegisterModule(typeof(WindowsAuthStub));
	}

	public void Init(HttpApplication application)
	{
		application.AuthenticateRequest += delegate
		{
			string header = application.Request.Headers["Authorization"];
			if (header == null || !header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase))
				return;
			string account = Encoding.UTF8.GetString(Convert.FromBase64String(header.Substring(6))).Split(':')[0];
			application.Context.User = new WindowsPrincipal(new WindowsIdentity(account, "Basic"));
		};
	}

	public void Dispose()
	{
	}
}
