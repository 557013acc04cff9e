namespace Pelvera.SPListX.Exporting
{
	using System;
	using System.IO;
	using System.IO.Compression;
	using DocumentFormat.OpenXml;
	using DocumentFormat.OpenXml.Packaging;
	using RemoteSiteModel;

	public partial class ListExporter
	{
		internal class FileExportWriter : ac
		{
			/// <summary>
			/// The runner core keeps the ZIP package open itself, so the methods of this class do
			/// no work.
			/// </summary>
			internal FileExportWriter(ListExporter c)
			{
				to = c;
			}

			#region Overriden Meethods

			/// <summary>
			///   Placeholder for opening the package file.
			///  Not used - because the package file has been opened and kept open in the runner core for ZIP option itself.
			/// </summary>
			/// <param name="packagePath">File path where the packaging should happen.</param>
			public void OpenOrCreate(string packagePath)
			{
			}

			/// <summary>
			///   Placeholder for disposing the package object; nothing is held here.
			/// </summary>
			public void Dispose()
			{
			}

			/// <summary>
			///   Returns part name for the given attachment.
			///  No part name is prepared here, so an empty string is returned.
			/// </summary>
			/// <param name="absoluteDestinationPath">Absolute destination file / package path</param>
			/// <param name="sourceItemInstance">Item from which the attachment has to be exported.</param>
			/// <param name="fileName">file Name</param>
			/// <returns>An empty string.</returns>
			public string PrepareAttachmentExport(string absoluteDestinationPath, ExportItem sourceItemInstance, string fileName)
			{
				return string.Empty;
			}

			/// <summary>
			///   Placeholder for writing the attachment; nothing is written here.
			/// </summary>
			/// <param name="filePath">Path of the attachment.</param>
			/// <param name="sourceFileObject">The source file object from which the attachment has to be exported.</param>
			/// <param name="writeNew">Always set to false.</param>
			/// <param name="createdDate">The created date of the attachment.</param>
			/// <param name="modifiedDate">The modified date of the attachment.</param>
			/// <returns>Always true, so the export can continue.</returns>
			public bool WriteAttachmentStream(string filePath, object sourceFileObject, out bool writeNew, DateTime createdDate, DateTime modifiedDate)
			{
				// Returning true with writeNew false lets the caller go on without writing a
				// separate file.
				writeNew = false;
				return true;
			}

			/// <summary>
			///   Placeholder for zipping the exported files; nothing is zipped here.
			/// </summary>
			/// <param name="absoluteDestinationPath">Absolute path of the destination file / folder.</param>
			public void ZipExportedFiles(string absoluteDestinationPath)
			{
			}

			#endregion
		}
	}
}
