/*
 * Static helpers that read addresses and display names from mail-style address text.
 * GetDisplayName and GetAddress split one entry around its last '<'.
 * GetEmailAddressesAndDisplayNames scans a whole list with ADDRESS_LIST_PATTERN, and the two
 * string methods join its results with ", ".
 */
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Dortarix.QuareVex.General
{
    public class MessageUtils
    {
        /// <summary>
        /// Group 2 is an optional double-quoted name and group 3 the full address; the angle
        /// brackets are optional, and commas, quotes, whitespace and '&lt;' end a match.
        /// </summary>
        public const string ADDRESS_LIST_PATTERN = @"(\""([^\""]*)\""\s*)?<?(([^<,\""\s@]+)@[^,>\""\s@]+)>?";

        public static string GetDisplayName(string message)
        {
            if (message == null)
            {
                return null;
            }

            int load = message.LastIndexOf('<');
            string strRt = null;

            // Requiring load > 0 makes text without '<', or starting with '<', return null instead
            // of an empty name.
            if (load > 0)
            {
                // Trims whitespace first so quotes around the name can then be removed.
                strRt = message.Substring(0, load).Trim().Trim('"');
            }

            return strRt;
        }

        public static string GetAddress(string message)
        {
            if (message == null)
            {
                return null;
            }

            int open = message.LastIndexOf('<');
            int close = message.LastIndexOf('>');

            // With no '>' after the last '<', the address runs to the end, so "Name <abc" gives
            // "abc".
            if (close <= open)
            {
                close = message.Length;
            }

            // Text without '<' is returned whole, trimmed.
            return (open >= 0 ? message.Substring(open + 1, close - open - 1) : message).Trim();
        }

        public static IList<System.Tuple<string, string>> GetEmailAddressesAndDisplayNames(string message)
        {
            var result = new List<System.Tuple<string, string>>();
            if (message != null)
            {
                foreach (var match in Regex.Matches(message, ADDRESS_LIST_PATTERN))
                {
                    var grp = ((System.Text.RegularExpressions.Match)match).Groups;
                    var strDisplay = grp[2].Value;
                    string strValue = grp[3].Value;
                    // An absent or empty quoted name becomes null.
                    var strDisplayName = string.IsNullOrEmpty(strDisplay) ? null : strDisplay;
                    result.Add(System.Tuple.Create<string,string>(strValue, strDisplayName));
                }
            }
            return result;
        }

        public static string GetEmailAddresses(string message)
        {
            var addressesAndNames = (GetEmailAddressesAndDisplayNames(message));
            // Null input or no matches gives null rather than an empty string.
            if(addressesAndNames.Any())
            {                
                return string.Join(", ", addressesAndNames.Select(x => x.Item1));
            }
            else
            {
                return null;
            }
        }

        public static string GetEmailDisplayNames(string message)
        {
            var addressesAndNames = (GetEmailAddressesAndDisplayNames(message));
            if(addressesAndNames.Any())
            {                
                // Missing names print as "" so each position matches the same entry in
                // GetEmailAddresses.
                return string.Join(", ", addressesAndNames.Select(x => "\"" + (x.Item2 ?? string.Empty) + "\""));
            }
            else
            {
                return null;
            }
        }
    }
}
