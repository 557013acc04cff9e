using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using Pelvera.DMS;
using Xunit;

namespace Logging.Tests
{
	[Collection("LogManager")]
	public class ProfileManagerTests : IDisposable
	{
		private readonly string folder = Path.Combine(Path.GetTempPath(), "credtests_" + Guid.NewGuid().ToString("N"));

		public ProfileManagerTests()
		{
			Directory.CreateDirectory(folder);
			Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(folder, "credentials.xml"));
			LogManager.Initialize(folder, "diag", new Dictionary<string, string>());
		}

		public void Dispose()
		{
			LogManager.Shutdown();
			Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", null);
			try { Directory.Delete(folder, true); } catch { }
		}

		[Fact]
		public void SavedProfileLoadsBackAsNetworkCredential()
		{
			Assert.True(ProfileManagerBase.AddProfile(@"CONTOSO\alice", "s3cret!"));
			Assert.False(ProfileManagerBase.AddProfile(@"CONTOSO\alice", "other"));
			Assert.True(ProfileManagerBase.IsProfileExists(@"contoso\ALICE"));
			Assert.Contains(@"CONTOSO\alice", ProfileManagerBase.GetProfiles());

			NetworkCredential credential = (NetworkCredential)ProfileManagerBase.GetNetworkCredential(@"CONTOSO\alice");
			Assert.Equal("alice", credential.UserName);
			Assert.Equal("CONTOSO", credential.Domain);
			Assert.Equal("s3cret!", credential.Password);
			Assert.DoesNotContain("s3cret!", File.ReadAllText(Path.Combine(folder, "credentials.xml")));
		}

		[Fact]
		public void LazyProfileIsCommittedAsAddThenUpdate()
		{
			ProfileManagerBase.LazyAddProfile("bob", "one");
			Assert.True(ProfileManagerBase.CommitLazyAdd());
			ProfileManagerBase.LazyAddProfile("bob", "two");
			Assert.True(ProfileManagerBase.CommitLazyAdd());
			Assert.Equal("bob", ProfileManagerBase.LazyUserName);
			Assert.Equal("two", ProfileManagerBase.GetProfilePasswordString("bob"));
		}

		[Fact]
		public void MissingProfileFallsBackToDefaultCredentials()
		{
			Assert.False(ProfileManagerBase.IsProfileExists("nobody"));
			Assert.Same(CredentialCache.DefaultCredentials, ProfileManagerBase.GetNetworkCredential("nobody"));
			Assert.Null(ProfileManagerBase.GetProfilePasswordString("nobody"));
			Assert.False(ProfileManagerBase.RemoveProfile("nobody"));
		}
	}
}
