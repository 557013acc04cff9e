/// <summary>
/// Computes a 32-bit FNV-1a hash over each UTF-16 character of the string; null yields zero.
/// </summary>
internal sealed class HashUtil
{
    internal static uint GetHashCode(string text)
    {
        uint hash = 0;
        if (text != null)
        {
            hash = 2166136261;
            for (int i = 0; i < text.Length; i++)
            {
                hash = (text[i] ^ hash) * 16777619;
            }
        }
        return hash;
    }
}
