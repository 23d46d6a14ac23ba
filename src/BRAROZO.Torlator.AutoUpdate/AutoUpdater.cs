/*
 * Decides whether a newer release is published and builds a message for the user. IsLatestVersion
 * checks connectivity first and, only when connected, reads an XML feed through DownloadFile and
 * GetUpgradeVersion. It compares the feed's first version element with the running version and
 * fills a message template. The result is kept in the static UpgradeMessage, so callers read it
 * after IsLatestVersion returns, and each call overwrites it. OpenLink separately opens a URL,
 * falling back to launching a browser.
 */
using System;
using System.Runtime.InteropServices;
using System.Net;
using System.Xml;
using System.IO;

namespace BRAROZO.Torlator.AutoUpdate
{
	/// <summary>
	/// Checks for and reports on newer published versions.
	/// </summary>
	public class AutoUpdater
	{
		
		/// <summary>
		/// Result of comparing the running version with the published one
		/// </summary>
		public enum VersionState
		{
			Latest,
			NotLatest,
			NotConnected,
			/// <summary>
			/// Null is only the starting value in IsLatestVersion; every path there replaces it
			/// before the switch, whose default throws.
			/// </summary>
			Null
		}

		/// <summary>
		/// Gets if there is a connection available to the internet
		/// </summary>
		[DllImport("wininet.dll", EntryPoint = "InternetGetConnectedState")]
		private extern static bool InternetGetConnectedState(out int Description,int ReservedValue);

		public static bool IsInternetConnected
		{
			get
			{
				int Desc;
				// The description flags are not used; only the return value matters.
				// Where there is no wininet (Mono on Linux) the framework's own check stands in.
				try { return InternetGetConnectedState(out Desc,0); }
				catch (DllNotFoundException) { return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable(); }
			}
		}

		#region Property to get Upgrade Message
		/// <summary>
		/// Empty until IsLatestVersion first runs; being static, it is shared by all callers and
		/// holds only the latest result.
		/// </summary>
		private static string _UpgradeMessage="";

		public static string UpgradeMessage
		{
			get {return AutoUpdater._UpgradeMessage;}
		}
		#endregion Property to get Upgrade Message

		#region Default messages
		/// <summary>
		/// The &lt;CurrentVersion&gt; and &lt;UpgradeVersion&gt; placeholders are filled in by
		/// IsLatestVersion; a template without a placeholder is left unchanged by that Replace
		/// call.
		/// </summary>
		private static readonly string NOTLATESTMESSAGETEXT = "You are running version <CurrentVersion>" 
			+ "\nVersion <UpgradeVersion> is available";
		
		private static readonly string LATESTMESSAGETEXT = "You are running version <CurrentVersion>" 
			+ "\nYour copy of BRAROZO Bookkeeping is up to date";
		private static readonly string NOTCONNECTEDMESSAGE = "You are running version <CurrentVersion> " 
			+ "\nA connection to the internet could not be found." 
			+ "\nIf the problem persists, please contact your IT Helpdesk or Internet Service Provider";

        public static readonly string CONNECTIONFAULTMESSAGE = "The software download was not completed successfully." + 
	     	"Please check your internet connection and try again." + "\nIf the problem persists, please contact your IT " + 
		    "Helpdesk or Internet Service Provider";

    	public static readonly string RSSMISSINGMESSAGE = "BRAROZO Bookkeeping cannot determine if this is the latest version " 
			+ "of the software." 
			+ "\nIt is recommended that you visit the BRAROZO website and download the latest version of BRAROZO Bookkeeping.";

		#endregion Default messages


		#region IsLatestVersion
		public static VersionState IsLatestVersion(System.Version currentversion,string url)
		{
			VersionState state = VersionState.Null;

			System.Version upgradeVersion=new System.Version("0.0.0.0");

			if (IsInternetConnected)
			{
			    upgradeVersion = GetUpgradeVersion(url);

				// For example, a feed version of 1.5.3 against a current 1.5.2 gives NotLatest; an
				// equal or older feed version gives Latest.
				if (upgradeVersion > currentversion)
					state = VersionState.NotLatest;
				else
					state = VersionState.Latest;
			}
			else
				state = VersionState.NotConnected;

			switch (state)
			{
				case VersionState.NotLatest :
					_UpgradeMessage = NOTLATESTMESSAGETEXT;
					break;
				case VersionState.Latest:
					_UpgradeMessage = LATESTMESSAGETEXT;
					break;
				case VersionState.NotConnected:
					_UpgradeMessage = NOTCONNECTEDMESSAGE;
					break;
				default:
					throw (new ApplicationException("VersionState should not be null"));
			}
			
			_UpgradeMessage = _UpgradeMessage.Replace("<CurrentVersion>",
				GetShortVersionString(currentversion));
			_UpgradeMessage = _UpgradeMessage.Replace("<UpgradeVersion>",
				GetShortVersionString(upgradeVersion));
		
			return state;
		}
		#endregion IsLatestVersion

		private static string GetShortVersionString(System.Version version)
		{
			string shortVersion = "";

			shortVersion += version.Major.ToString() +".";
			shortVersion += version.Minor.ToString() +".";
			shortVersion += version.Build.ToString();

			return shortVersion;
		}

		#region WebResponse methods
		/// <summary>
		/// get the version number from the Published xml file 
		/// </summary>
		private static System.Version GetUpgradeVersion(string url)
		{
			XmlDocument xdoc = new XmlDocument();
			// With no resolver, external DTDs or entities referenced by the feed are not fetched.
			xdoc.XmlResolver = null;
			
			// Download or parse failures are not caught here and propagate out of IsLatestVersion. The
			// response is closed after reading, which gives its connection back for the next check.
			using (System.IO.Stream feed = DownloadFile(url)) xdoc.Load(feed);
			// If the feed has no version element, this empty Version (0.0) is returned; it
			// compares lower than the current version, so the result is Latest.
			System.Version xmlversion = new System.Version();

			XmlNodeList nodes = xdoc.GetElementsByTagName("version");
			
			foreach (XmlNode nd in nodes)
			{
				// Only the first version element counts; text that Version cannot parse throws.
				xmlversion = new System.Version(nd.InnerText);
				break;
			}

			return xmlversion;
		}

		private static System.IO.Stream DownloadFile(string url)
		{
			Uri uri =  new Uri(url);
			HttpWebRequest _HttpWebRequest = (HttpWebRequest) HttpWebRequest.Create(uri);
			// The timeout is in milliseconds, so GetResponse waits up to ten seconds.
			_HttpWebRequest.Timeout = 10000;
			_HttpWebRequest.UserAgent = "BRAROZO Bookkeeping 1.5.2";

			// GetResponse throws a WebException on timeouts and non-success HTTP statuses.
			HttpWebResponse _HttpWebResponse=(HttpWebResponse)_HttpWebRequest.GetResponse();
				
			return _HttpWebResponse.GetResponseStream();
		}
		#endregion WebResponse

		#region Open URL
		public static void OpenLink(string sUrl)
		{
			try
			{
				System.Diagnostics.Process.Start(sUrl);
			}
			catch(Exception e)
			{
				// A Win32Exception is swallowed with no fallback; any other failure makes a second
				// attempt that passes the URL to IExplore.exe.
				if (!(e is System.ComponentModel.Win32Exception))
				{
					try
					{
						System.Diagnostics.ProcessStartInfo info =
							new System.Diagnostics.ProcessStartInfo("IExplore.exe",sUrl);
						System.Diagnostics.Process.Start(info);
						info = null;
					}
					catch(Exception ex)
					{
						throw(ex);
					}	
				}
			}
		}
		#endregion Open URL
	}
}
