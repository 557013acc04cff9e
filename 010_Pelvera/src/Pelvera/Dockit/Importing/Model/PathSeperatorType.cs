namespace Pelvera.Dockit.Importing.Model
{
	public enum PathSeperatorType
	{
		Semicolon,
		Colon,
		Comma,
		Pipe,
		Slash,
		Arrow
	}
}
