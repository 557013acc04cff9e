namespace Pelvera.Dockit.Importing.Model
{
	public enum MultipleValueSeperatorType
	{
		Semicolon,
		Colon,
		Comma,
		Pipe,
		Slash
	}
}
