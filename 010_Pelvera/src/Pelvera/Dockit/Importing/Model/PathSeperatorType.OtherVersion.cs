/*
 * Defines six separator choices as plain enum members numbered from zero.
 */
namespace Pelvera.Dockit.Importing.Model
{
    public enum PathSeperatorType
    {
        /// <summary>
        /// Being first, Semicolon is the value any unset field of this type holds.
        /// </summary>
        Semicolon,
        Colon,
        Comma,
        Pipe,
        Slash,
        Arrow
    }
}
