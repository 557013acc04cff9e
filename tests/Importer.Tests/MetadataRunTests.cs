using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.SharePoint.Client;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.ProcessManagement;
using Xunit;
using File = System.IO.File;
using RunTaskResult = Pelvera.DocKIT.RunTaskResult;

namespace Importer.Tests
{
    /// <summary>
    /// Job 2: the fields of the imported items take their values from a CSV metadata sheet and from the files' document
    /// properties through the task's column mapping.
    /// </summary>
    public class MetadataRunTests : IDisposable
    {
        private readonly ImporterSite _site = new ImporterSite();

        public void Dispose()
        {
            _site.Dispose();
        }

        /// <summary>
        /// Job 2: a batch import whose list of paths is also its metadata sheet: the sheet's DocType column fills the
        /// field of that name, and the task's column mapping fills DocTitle from the file's Title property.
        /// </summary>
        [Fact]
        public void ImportWithMetadataSheetAndFilePropertiesFillsTheFields()
        {
            _site.AddField("<Field Type=\"Text\" DisplayName=\"DocType\" Name=\"DocType\" />");
            _site.AddField("<Field Type=\"Text\" DisplayName=\"DocTitle\" Name=\"DocTitle\" />");
            string report = Path.Combine(_site.Source, "report.docx");
            using (WordprocessingDocument document = WordprocessingDocument.Create(report, DocumentFormat.OpenXml.WordprocessingDocumentType.Document))
            {
                document.AddMainDocumentPart().Document = new Document(new Body());
                document.PackageProperties.Title = "Annual report";
            }
            string sheet = Path.Combine(_site.Root, "metadata.csv");
            File.WriteAllLines(sheet, new[] { StringResource.SourcePathColumnName + "," + StringResource.DestinationUrlColumnName + ",DocType",
                                              "\"" + report + "\",\"" + _site.LibraryFullUrl + "\",Invoice" });
            MappingSettings template = MappingSettings.LoadTemplate("Properties");
            Directory.CreateDirectory(Path.GetDirectoryName(template.MappingSettingsFile));
            template.ColumnMapping.Columns.Add(new MappingColumns("DocTitle", TaskConstants.FILE_PROPERTY, "Title", ""));
            template.Save();
            TaskSettings task = _site.NewTask("Metadata1", TaskTypeValue.ContentImport);
            task.BatchFile.BatchFileName = sheet;
            task.MappingMetadata.MetadataFile = sheet;
            task.MappingMetadata.MetadataOption = MetadataOptions.ImportAll;
            task.MappingMetadata.TemplateName = "Properties";
            Assert.True(task.Save(true));

            Assert.Equal(RunTaskResult.Completed, _site.Run("Metadata1", TaskTypeValue.ContentImport));

            Assert.Equal("Invoice", _site.FieldOf(ImporterSite.LibraryUrl + "/report.docx", "DocType"));
            Assert.Equal("Annual report", _site.FieldOf(ImporterSite.LibraryUrl + "/report.docx", "DocTitle"));
        }

        /// <summary>
        /// A folder whose modified-by user the task gives no value for takes the modified-by alternate user that the
        /// task names, while the created-by alternate is SharePoint's default (TaskRunner.FolderSystemMetadata, folder modified-by).
        /// </summary>
        [Fact]
        public void FolderModifiedByTakesItsOwnAlternateUser()
        {
            const BindingFlags flags = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            TaskRunner runner = _site.Runner("Folders", TaskTypeValue.ContentImport);
            MappingSettings mapping = new MappingSettings();
            mapping.MetadataSettings.ImportFolderModifiedBy = true;
            mapping.MetadataSettings.FolderModifiedByOptions = SystemUserUpdateOptions.None;
            mapping.MetadataSettings.AlternateFolderCreatedByType = AlternatevlaueType.SharePointDefault;
            mapping.MetadataSettings.AlternateFolderModifiedByType = AlternatevlaueType.Specified;
            mapping.MetadataSettings.AlternateFolderModifiedBy = "TEST\\admin";
            typeof(TaskRunner).GetField("_mappingSettings", flags).SetValue(runner, mapping);
            // System users are written through the metadata service; here it has answered that it can write them.
            FieldInfo updaterField = typeof(TaskRunner).GetField("_x64updater", flags);
            object updater = FormatterServices.GetUninitializedObject(updaterField.FieldType);
            updaterField.FieldType.GetField("_verified", flags).SetValue(updater, true);
            updaterField.SetValue(runner, updater);
            var list = (Pelvera.SharePoint.Lists.List)typeof(TaskRunner).GetField("_list", flags).GetValue(runner);
            string adminId;
            using (var context = new ClientContext(_site.SiteUrl))
            {
                User admin = context.Web.EnsureUser("TEST\\admin");
                context.Load(admin);
                context.ExecuteQuery();
                adminId = admin.Id.ToString();
            }

            var modifiedBy = (FieldValues)typeof(TaskRunner).GetMethod("AssignFolderModifiedBy", flags)
                .Invoke(runner, new object[] { null, new Pelvera.SharePoint.Lists.RemoteFolder(list, ImporterSite.LibraryUrl), _site.Source });

            Assert.Equal(adminId, modifiedBy.FieldValue);
        }

        /// <summary>
        /// The days-between formula (gettimetostring) on a file's created date under a day-first culture: the date,
        /// which the file's properties give as text of the current culture, is read in that culture (TaskRunner.SolveFormula).
        /// </summary>
        [Fact]
        public void DaysSinceTheFilesCreatedDateUnderADayFirstCulture()
        {
            DateTime created = new DateTime(2020, 5, 25).Add(DateTime.Now.TimeOfDay);
            string report = Path.Combine(_site.Source, "dated.docx");
            using (WordprocessingDocument document = WordprocessingDocument.Create(report, DocumentFormat.OpenXml.WordprocessingDocumentType.Document))
            {
                document.AddMainDocumentPart().Document = new Document(new Body());
                document.PackageProperties.Created = created.ToUniversalTime();
            }
            TaskRunner runner = _site.Runner("Formula", TaskTypeValue.ContentImport);
            runner.ErrorList = new System.Data.DataTable();
            foreach (string column in new[] { "Field", "Position", "Remarks" })
                runner.ErrorList.Columns.Add(column);
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-GB");
            try
            {
                object[] arguments = { "gettimetostring", "Now" + Compat.EvaluateFormula_SplitRegx() + "DateCreated." + Compat.EvaluateFormula_Types_File(), null, report, null };
                string days = (string)typeof(TaskRunner).GetMethod("SolveFormula", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(runner, arguments);

                Assert.Equal((DateTime.Now.Date - created.Date).Days.ToString(), days);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        /// <summary>
        /// The days-between formula on a date of the item's metadata row, with no date format set for the task: the date
        /// is read without a format, as the formula's main value is (TaskRunner.SolveFormula).
        /// </summary>
        [Fact]
        public void DaysSinceAMetadataDateWithNoDateFormat()
        {
            DateTime due = new DateTime(2020, 5, 25).Add(DateTime.Now.TimeOfDay);
            TaskRunner runner = _site.Runner("Formula", TaskTypeValue.ContentImport);
            runner.ErrorList = new System.Data.DataTable();
            foreach (string column in new[] { "Field", "Position", "Remarks" })
                runner.ErrorList.Columns.Add(column);
            var metadata = new System.Collections.Generic.Dictionary<string, object> { { "Due", due.ToString(CultureInfo.InvariantCulture) } };

            object[] arguments = { "gettimetostring", "Now" + Compat.EvaluateFormula_SplitRegx() + "Due." + Compat.EvaluateFormula_Types_MetaData(), metadata, "", null };
            string days = (string)typeof(TaskRunner).GetMethod("SolveFormula", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(runner, arguments);

            Assert.Equal((DateTime.Now.Date - due.Date).Days.ToString(), days);
        }
    }
}
