// Stand-in store for the CredentialManagement package: keeps credentials in an XML file instead of the
// Windows Credential Manager. The file is CREDENTIAL_STORE_PATH if set, else
// <LocalApplicationData>/CredentialManagement/credentials.xml. Targets compare without case, as on Windows.
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace CredentialManagement
{
	internal static class CredentialStore
	{
		private static readonly object SyncRoot = new object();

		internal static string StorePath
		{
			get
			{
				string path = Environment.GetEnvironmentVariable("CREDENTIAL_STORE_PATH");
				if (string.IsNullOrEmpty(path))
				{
					path = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "CredentialManagement"), "credentials.xml");
				}
				return path;
			}
		}

		internal static List<Credential> All()
		{
			lock (SyncRoot)
			{
				return Read();
			}
		}

		internal static Credential Find(string target, CredentialType type)
		{
			lock (SyncRoot)
			{
				return Read().Find(c => c.Type == type && string.Equals(c.Target, target, StringComparison.OrdinalIgnoreCase));
			}
		}

		internal static void Save(Credential credential)
		{
			lock (SyncRoot)
			{
				List<Credential> all = Read();
				all.RemoveAll(c => c.Type == credential.Type && string.Equals(c.Target, credential.Target, StringComparison.OrdinalIgnoreCase));
				all.Add(Credential.FromStore(credential.Target, credential.Type, credential.Username, credential.Password, credential.Description, credential.PersistanceType));
				Write(all);
			}
		}

		internal static bool Delete(string target, CredentialType type)
		{
			lock (SyncRoot)
			{
				List<Credential> all = Read();
				int removed = all.RemoveAll(c => c.Type == type && string.Equals(c.Target, target, StringComparison.OrdinalIgnoreCase));
				if (removed > 0)
				{
					Write(all);
				}
				return removed > 0;
			}
		}

		private static List<Credential> Read()
		{
			List<Credential> list = new List<Credential>();
			string path = StorePath;
			if (!File.Exists(path))
			{
				return list;
			}
			XmlDocument document = new XmlDocument();
			document.Load(path);
			foreach (XmlElement element in document.DocumentElement.SelectNodes("Credential"))
			{
				list.Add(Credential.FromStore(
					element.GetAttribute("Target"),
					(CredentialType)Enum.Parse(typeof(CredentialType), element.GetAttribute("Type")),
					element.GetAttribute("Username"),
					element.GetAttribute("Password"),
					element.GetAttribute("Description"),
					(PersistanceType)Enum.Parse(typeof(PersistanceType), element.GetAttribute("Persistance"))));
			}
			return list;
		}

		private static void Write(List<Credential> all)
		{
			string path = StorePath;
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			XmlDocument document = new XmlDocument();
			XmlElement root = document.CreateElement("Credentials");
			document.AppendChild(root);
			foreach (Credential credential in all)
			{
				XmlElement element = document.CreateElement("Credential");
				element.SetAttribute("Target", credential.Target ?? string.Empty);
				element.SetAttribute("Type", credential.Type.ToString());
				element.SetAttribute("Username", credential.Username ?? string.Empty);
				element.SetAttribute("Password", credential.Password ?? string.Empty);
				element.SetAttribute("Description", credential.Description ?? string.Empty);
				element.SetAttribute("Persistance", credential.PersistanceType.ToString());
				root.AppendChild(element);
			}
			document.Save(path);
		}
	}
}
