' The files of this part that compile in 039's project (the From022 group there) read its string tables.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.XPlica.UI")>
