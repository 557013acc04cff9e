// Assembly attributes of the DocKIT library (missing from the first commit): the importer's other version builds its
// column mapping with ColumnMapping's internal constructor (010 App.Models.ImportJob.BuildColumnMapping).
using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.Dockit.Importing")]
