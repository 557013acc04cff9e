using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.SharePoint.Core.Tests")]
