// ListValueSplitter's list splitting under the name BdcFields calls it by (missing from the first commit): a packed
// multi-value text (wrapped at both ends in the list delimiter ResourceStrings.arw(), its values between the same
// delimiters) split into its values.
using System;

namespace ListValueSplitter
{
    public static partial class FieldNameEncoder
    {
        public static string[] disuv(string packedValue)
        {
            if (string.IsNullOrEmpty(packedValue))
            {
                return new string[0];
            }
            return packedValue.Split(new[] { Resources.ResourceStrings.arw() }, StringSplitOptions.RemoveEmptyEntries);
        }
    }
}
