// Stand-in for the obfuscator's string table of NORMENIA (Support.ResourceStrings), which is not
// in the source: the hidden strings stay hidden. GetString answers a placeholder, the index as text,
// which is not the hidden string. The resource sets that the program names through it (Resources2,
// LocalizedStrings) ship under these placeholder names.
using System.Globalization;

namespace Support
{
    public static class ResourceStrings
    {
        public static string GetString(int index)
        {
            return index.ToString(CultureInfo.InvariantCulture);
        }
    }
}
