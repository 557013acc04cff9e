using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("Pelvera.Logging.Tests")]
[assembly: InternalsVisibleTo("Pelvera.Dockit.UI")]
[assembly: InternalsVisibleTo("Pelvera.XPlica.UI")]
