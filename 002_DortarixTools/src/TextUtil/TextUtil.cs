using System.IO;
using System.Linq;

namespace Dortarix.Tools.TextUtil
{
    public static class TextUtil
    {
        /// <summary>
        /// Replaces each character that a file name cannot hold with '_'.
        /// </summary>
        public static string Parse2Filename(string text)
        {
            if (text == null)
            {
                return null;
            }
            char[] invalid = Path.GetInvalidFileNameChars().Concat(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }).ToArray();
            return new string(text.Select(c => invalid.Contains(c) ? '_' : c).ToArray());
        }
    }
}
