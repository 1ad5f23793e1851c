using System;
using System.Net.Sockets;
using System.Globalization;

namespace Dortarix.Tools.Network
{
    /// <summary>
    /// Class for handling an IPv6 address or ranges of addresses.
    /// </summary>
    public class IPv6Range : IPRange
    {
        /// <summary>
        /// A list of limits for this IPv6 range.
        /// 
        /// The limit list is constructed of lower and upper limit pairs, one for each group in the range string. 
        /// E.g. the range string "1:2:3:4:5:6:7:8" will result in a limit list of { 1, 1, 2, 2, 3, 3, 4, 4, 5, 5, 6, 6, 7, 7, 8, 8 }. 
        /// And, the range string "1:2:3:4:5:6:[7-8]:[a-f]" will result in a limit list of { 1, 1, 2, 2, 3, 3, 4, 4, 5, 5, 6, 6, 7, 8, 10, 15 }.
        /// </summary>
        internal int[] limits = new int[16];

        /// <summary>
        /// Construct a new IPv6Range class from the given range string.
        /// 
        /// The range string is a string in the format "a:b:c:d:e:f:g:h" where one or more of the
        /// eight groups can be in the format "[x-y]", to specify an inclusive range.
        /// </summary>
        /// <param name="rangeString">The range string to construct the class from.</param>
        public IPv6Range(string rangeString)
        {
            // A null or empty range string is rejected up front, before any parsing.
            if (String.IsNullOrEmpty(rangeString))
            {
                throw new ArgumentOutOfRangeException("rangeString", "Empty string was specified.");
            }

            // v6 adresses can either be specified by fully spelt out groups (example: 2001:0db8:0000:0000:0000:ff00:0042:8329)
            // or by using a short form notation with zero groups missing, in case of which the "::" denotes missing zero groups.
            // (example: 2001:db8::ff00:42:8329)
            // GetCanonicalFormat normalizes both, by separating the range string by : and then inserting zero groups if necessary,
            // to a total of 8 groups.
            string[] groups = GetCanonicalFormat(rangeString);

            // Index into limits: each group i owns slots 2i (lower bound) and 2i+1 (upper bound).
            int limit = 0;

            for (int i = 0; i < 8; i++)
            {
                string currentGroup = groups[i];

                // A bracketed group is a hexadecimal range. For example, "[a-f]" stores 10 and 15.
                if (currentGroup.StartsWith("[") && currentGroup.EndsWith("]"))
                {
                    // strip the starting and ending brackets
                    currentGroup = currentGroup.Trim(new char[] { '[', ']' });

                    // split the current group by the separator
                    string[] groupLimits = currentGroup.Split('-');

                    if (groupLimits.Length == 2)
                    {
                        // this group contains a range, so store its two limits (parsing it as hex, since it's a v6 address)
                        limits[limit] = Int32.Parse(groupLimits[0], NumberStyles.HexNumber);
                        limits[limit + 1] = Int32.Parse(groupLimits[1], NumberStyles.HexNumber);
                    }
                    else
                    {
                        throw new ArgumentOutOfRangeException("rangeString", "Invalid separator for range: " + rangeString);
                    }
                }
                else
                {
                    // otherwise, store the same number as the two limits, so that
                    // if this group is iterated over, we still don't go out of bounds
                    // ints are parsed as hex, since it's a v6 address
                    limits[limit] = limits[limit + 1] = Int32.Parse(currentGroup, NumberStyles.HexNumber);
                }

                limit += 2;
            }
        }

        /// <summary>
        /// Check if the specified IPv6 address is falls inside the range.
        /// </summary>
        /// <param name="ip">The IPv6 address to check.</param>
        /// <returns>Returns true if the IPv6 address exists inside the range, false otherwise.</returns>
        public override bool IsInRange(string ip)
        {
            // Null or empty input is not in any range, so it returns false rather than throwing.
            if (String.IsNullOrEmpty(ip))
            {
                return false;
            }

            // initialize the result to true by default
            bool result = true;

            // remove starting and ending square brackets of the ip, in case it is an url
            string[] groups = GetCanonicalFormat(ip.TrimStart(new char[] { '[' }).TrimEnd(new char[] { ']' }));
            int limit = 0;
            for (int i = 0; i < 8; i++)
            {
                // parse group as an hex number, since this is a v6 address
                int currentGroup = Int32.Parse(groups[i], NumberStyles.HexNumber);

                // if the current group number does not fall
                // into the current limit, set the result to
                // false and stop checking the rest of the groups
                if (!(currentGroup >= limits[limit] &&
                        currentGroup <= limits[limit + 1]))
                {
                    result = false;
                    break;
                }

                limit += 2;
            }

            return result;
        }

        /// <summary>
        /// Fills zero groups and normalizes a ipv6 address
        /// </summary>
        /// <param name="ip">
        ///     The ip address to be normalized, 
        ///     it could be in the short (2001:db8::1) or full blown (2001:db8:0:0:0:0:0:1) versions.
        /// </param>
        /// <returns>Array containing all ipv6 address groups.</returns>
        internal string[] GetCanonicalFormat(string ip)
        {
            // split the range string by the colon character
            string[] groups = ip.Split(':');

            // if there are 8 colon-separated groups, and none of which is empty, then there is nothing to be done!
            // (empty meaning that two colons are next to each other: ::)
            bool needsCanonicalConversion = true;
            // The flag is named in reverse: true means the input is already 8 non-empty groups and
            // is used as is, false means the gap must be filled.
            if (groups.Length < 8)
            {
                needsCanonicalConversion = false;
            }
            else if (groups.Length == 8)
            {
                foreach (var group in groups)
                {
                    if (String.IsNullOrEmpty(group))
                    {
                        // if a group is empty, then this address is the short version, meaning it would be necessary to canonalize
                        needsCanonicalConversion = false;
                        break;
                    }
                }
            }
            else
            {
                // Nine or more groups throw, even for forms such as "1:2:3:4:5:6:7::" that split
                // into 9 pieces.
                throw new ArgumentOutOfRangeException("rangeString", "More than 8 groups specified.");
            }

            string[] canonicalGroups = new string[] { "0", "0", "0", "0", "0", "0", "0", "0" };

            if (needsCanonicalConversion)
            {
                // already in canonical form
                canonicalGroups = groups;
            }
            else
            {
                // parse from left to right filling groups until the empty one appears
                for (int i = 0; i < groups.Length; i++)
                {
                    // A left-to-right copy that stops at the first empty piece, which marks the
                    // start of "::".
                    if (String.IsNullOrEmpty(groups[i]))
                    {
                        break;
                    }
                    canonicalGroups[i] = groups[i];
                }

                // parse from right to left filling groups until the empty one appears
                for (int i = groups.Length - 1, j = 7; i >= 0; i--, j--)
                {
                    if (String.IsNullOrEmpty(groups[i]))
                    {
                        break;
                    }
                    canonicalGroups[j] = groups[i];
                }
            }

            return canonicalGroups;
        }
    }
}
