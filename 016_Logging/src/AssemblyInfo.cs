using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.Logging.Tests")]
