/*
 * Holds one record of eight text values and an integer version, all set once by the constructor
 * and exposed only through read-only properties.
 */
namespace App.Migration {

	public class DocumentRecord {
		private int version;
		private string name = string.Empty;
		private string path = string.Empty;
		private string url = string.Empty;
		private string owner = string.Empty;
		private string modified = string.Empty;
		private string author = string.Empty;
		private string summary = string.Empty;
		private string comments = string.Empty;

		/// <summary>
		/// Arguments map by position, not by name: field is stored as Name, sheetHex as Path,
		/// sheetName as Url, columnAddress as Owner, count as Modified, fieldType as Author,
		/// columnType as Summary, fieldNameDisplay as Comments and iSeq as Version.
		/// </summary>
		public DocumentRecord(string field, string sheetHex, string sheetName, string columnAddress, string count
						, string fieldType, string columnType, string fieldNameDisplay, int iSeq) {
			name = field;
			path = sheetHex;
			url = sheetName;
			owner = columnAddress;
			modified = count;
			author = fieldType;
			summary = columnType;
			comments = fieldNameDisplay;
			version = iSeq;
		}

		public string Name {
			get { return name; }
		}

		public string Path {
			get { return path; }
		}

		public string Url {
			get { return url; }
		}

		public string Owner {
			get { return owner; }
		}

		public string Modified {
			get { return modified; }
		}

		public string Author {
			get { return author; }
		}

		public string Summary {
			get { return summary; }
		}

		public string Comments {
			get { return comments; }
		}

		public int Version {
			get { return version; }
		}
	}
}
