using System;
using System.Net.Sockets;

namespace Dortarix.Tools.Network
{
    /// <summary>
    /// Class for handling an IPv4 address or ranges of addresses.
    /// </summary>
    public class IPv4Range : IPRange
    {
        /// <summary>
        /// A list of limits for this IPv4 range.
        /// 
        /// The limit list is constructed of lower and upper limit pairs, one for each group in the range string. 
        /// E.g. the range string "1.2.3.4" will result in a limit list of { 1, 1, 2, 2, 3, 3, 4, 4 }. 
        /// And, the range string "1.2.[3-8].[40-80]" will result in a limit list of { 1, 1, 2, 2, 3, 8, 40, 80 }.
        /// </summary>
        internal int[] limits = new int[8];

        /// <summary>
        /// Construct a new IPv4Range class from the given range string.
        /// 
        /// The range string is a string in the format "a.b.c.d" where one or more of the
        /// four groups can be in the format "[x-y]", to specify an inclusive range.
        /// </summary>
        /// <param name="rangeString">The range string to construct the class from.</param>
        public IPv4Range(string rangeString)
        {
            // A null or empty range string is rejected up front, before any parsing.
            if (String.IsNullOrEmpty(rangeString))
            {
                throw new ArgumentOutOfRangeException("rangeString", "Empty string was specified.");
            }

            // split the range string by the 4 period characters
            string[] groups = rangeString.Split('.');
            // Index into limits: each group i owns slots 2i (lower bound) and 2i+1 (upper bound).
            int limit = 0;

            if (groups.Length == 4)
            {
                for (int i = 0; i < 4; i++)
                {
                    string currentGroup = groups[i];

                    // A bracket group "[x-y]" is a range. For example, "[3-8]" stores 3 and 8, and
                    // the check then accepts 3 through 8 inclusive.
                    if (currentGroup.StartsWith("[") && currentGroup.EndsWith("]"))
                    {
                        // strip the starting and ending brackets
                        currentGroup = currentGroup.Trim(new char[] { '[', ']' });

                        // split the current group by the separator
                        string[] groupLimits = currentGroup.Split('-');

                        if (groupLimits.Length == 2)
                        {
                            // this group contains a range, so store its two limits
                            limits[limit] = Convert.ToInt32(groupLimits[0]);
                            // A reversed range such as "[8-3]" is accepted here but matches
                            // nothing, because no value is both ≥8 and ≤3.
                            limits[limit + 1] = Convert.ToInt32(groupLimits[1]);

                            // check that the limits are valid
                            if (limits[limit] < 0 || limits[limit] > 255 || limits[limit + 1] < 0 || limits[limit + 1] > 255)
                            {
                                throw new ArgumentOutOfRangeException("rangeString", "Invalid limits for range: " + rangeString);
                            }
                        }
                        else
                        {
                            throw new ArgumentOutOfRangeException("rangeString", "Invalid separator for range: " + rangeString);
                        }
                    }
                    else
                    {
                        // otherwise, store the same number as the two limits, so that
                        //  if this group is iterated over, we still don't go out of bounds
                        limits[limit] = limits[limit + 1] = Convert.ToInt32(currentGroup);
                    }

                    limit += 2;
                }
            }
            else
            {
                throw new ArgumentOutOfRangeException("rangeString", "More or less than 4 groups specified: " + rangeString);
            }
        }

        /// <summary>
        /// Check if the specified IPv4 address is falls inside the range.
        /// </summary>
        /// <param name="ip">The IPv4 address to check.</param>
        /// <returns>Returns true if the IPv4 address exists inside the range, false otherwise.</returns>
        public override bool IsInRange(string ip)
        {
            // Null or empty input is not in any range, so it returns false rather than throwing.
            if (String.IsNullOrEmpty(ip))
            {
                return false;
            }

            // initialize the result to true by default
            bool result = true;

            // split the IP address by the 4 period characters
            string[] groups = ip.Split('.');

            if (groups.Length == 4)
            {
                int limit = 0;

                for (int i = 0; i < 4; i++)
                {
                    // Non-numeric groups throw FormatException from Convert instead of returning
                    // false.
                    int currentGroup = Convert.ToInt32(groups[i]);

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
            }
            else
            {
                return false;
            }

            return result;
        }
    }
}
