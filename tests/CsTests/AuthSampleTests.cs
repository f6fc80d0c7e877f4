/*
 * Starts 003_AuthSample through start.sh on port 8083 once for the test class and kills the script
 * when the fixture is disposed. The tests fetch WebForm1.aspx with or without HTTP Basic
 * credentials and check the identity fields the page prints. Before visiting, the test creates a
 * local group and a member account so that one visitor can show as admin.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Text;
using System.Threading;
using Xunit;

/// <summary>003_AuthSample started with start.sh, as a new user starts it; stopped when disposed.</summary>
public sealed class AuthSampleSite : IDisposable
{
	public readonly HttpClient Client = new HttpClient { BaseAddress = new Uri("http://127.0.0.1:8083/") };
	private readonly Process start;

	public AuthSampleSite()
	{
		string root = AppContext.BaseDirectory;
		// Walks up from the build output directory until it reaches the directory that holds
		// start.sh.
		while (!File.Exists(Path.Combine(root, "start.sh")))
			root = Path.GetDirectoryName(root.TrimEnd('/'));
		start = Process.Start(Path.Combine(root, "start.sh"), "003_AuthSample 8083");
		// Polls once a second, up to 180 times; any status other than 502 means the site is up,
		// and refused connections surface as AggregateException and are retried.
		for (int i = 0; i < 180; i++, Thread.Sleep(1000))
			try
			{
				if (Client.GetAsync("").Result.StatusCode != HttpStatusCode.BadGateway)
					return;
			}
			catch (AggregateException)
			{
			}
		// Stops the script before throwing, so a failed start leaves no process running.
		Dispose();
		throw new TimeoutException("003_AuthSample did not start");
	}

	public void Dispose()
	{
		Process.Start("kill", start.Id.ToString()).WaitForExit();
		start.WaitForExit();
	}
}

public class AuthSampleTests : IClassFixture<AuthSampleSite>
{
	private readonly AuthSampleSite site;

	public AuthSampleTests(AuthSampleSite site)
	{
		this.site = site;
	}

	private string Visit(string account)
	{
		var request = new HttpRequestMessage(HttpMethod.Get, "WebForm1.aspx");
		if (account != null)
			request.Headers.Add("Authorization", "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(account + ":any")));
		return site.Client.SendAsync(request).Result.Content.ReadAsStringAsync().Result;
	}

	[Fact]
	public void WebForm1ShowsVisitorsWindowsIdentityAndAdminGroup()
	{
		// With -f, groupadd still succeeds when the group already exists, so a rerun gets past
		// this step.
		Process.Start("groupadd", "-f Администраторы").WaitForExit();
		Process.Start("useradd", "-G Администраторы authsampleadmin").WaitForExit();

		Assert.StartsWith("<p><b>Name:</b> </p><p><b>Authentication type:</b> </p><p><b>Is authenticated:</b> False</p><p><b>Is admin:</b> False</p>",
			Visit(null));
		Assert.StartsWith("<p><b>Name:</b> root</p><p><b>Authentication type:</b> Basic</p><p><b>Is authenticated:</b> True</p><p><b>Is admin:</b> False</p>",
			Visit("root"));
		string admin = Visit("authsampleadmin");
		Assert.Contains("<p><b>Name:</b> authsampleadmin</p>", admin);
		Assert.Contains("<p><b>Is admin:</b> True</p>", admin);
	}
}
