/*
 * Tests the update check, AutoUpdater.IsLatestVersion, against a throwaway HTTP server on loopback
 * that serves a minimal RSS feed. Serve starts the server and returns the feed address, Feed
 * builds the body, and each test checks the returned VersionState, the UpgradeMessage text, or the
 * exception.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using BRAROZO.Torlator.AutoUpdate;
using Xunit;

namespace FinApp.Tests
{
    public class AutoUpdateTests
    {
        // Serves the RSS feed (or a 404 when null) to the given number of requests on a free loopback port and returns
        // its address.
        static string Serve(string rss, int requests = 1)
        {
            // Binding to port 0 makes the OS pick a free port; the probe is stopped again at once
            // so the HttpListener can take that port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            string url = "http://127.0.0.1:" + port + "/rss.xml";
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(() =>
            {
                // The thread answers exactly `requests` requests and then stops the listener, so a
                // test must set the count to the number of checks it makes.
                for (int i = 0; i < requests; i++)
                {
                    var ctx = listener.GetContext();
                    if (rss == null) ctx.Response.StatusCode = 404;
                    else
                    {
                        byte[] body = Encoding.UTF8.GetBytes(rss);
                        // No keep-alive and an exact length, so each response ends on its own and
                        // the next check opens a fresh connection.
                        ctx.Response.KeepAlive = false;
                        ctx.Response.ContentLength64 = body.Length;
                        ctx.Response.OutputStream.Write(body, 0, body.Length);
                    }
                    ctx.Response.Close();
                }
                listener.Stop();
            }) { IsBackground = true }.Start();
            return url;
        }

        static string Feed(string version)
        {
            return "<rss><channel><item><version>" + version + "</version></item></channel></rss>";
        }

        [Theory]
        [InlineData("2.0.0.0", AutoUpdater.VersionState.NotLatest, "Version 2.0.0 is available")]
        [InlineData("1.5.2.0", AutoUpdater.VersionState.Latest, "is up to date")]
        [InlineData("1.0.0.0", AutoUpdater.VersionState.Latest, "is up to date")]
        public void ComparesTheRunningVersionWithThePublishedOne(string published, AutoUpdater.VersionState expected, string message)
        {
            var state = AutoUpdater.IsLatestVersion(new Version("1.5.2.0"), Serve(Feed(published)));
            Assert.Equal(expected, state);
            Assert.Contains("You are running version 1.5.2", AutoUpdater.UpgradeMessage);
            Assert.Contains(message, AutoUpdater.UpgradeMessage);
        }

        [Fact]
        public void AMissingFeedFailsTheCheck()
        {
            // With a null feed the server answers 404, which surfaces from the check as a
            // WebException.
            Assert.Throws<WebException>(() => AutoUpdater.IsLatestVersion(new Version("1.5.2.0"), Serve(null)));
        }

        // Start and Options > Check Now, twice: each check of a run gets its answer from the one feed.
        [Fact]
        public void EachCheckOfARunReadsTheFeed()
        {
            // Three requests are served. If any check does not reach the server, that check gets
            // no answer.
            string url = Serve(Feed("2.0.0.0"), 3);
            for (int i = 0; i < 3; i++)
                Assert.Equal(AutoUpdater.VersionState.NotLatest, AutoUpdater.IsLatestVersion(new Version("1.5.2.0"), url));
        }
    }
}
