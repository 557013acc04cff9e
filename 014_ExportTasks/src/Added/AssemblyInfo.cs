using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("ListExporter.Tests")]
