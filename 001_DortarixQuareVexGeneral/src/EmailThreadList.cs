/*
 * Holds a list of emails with a page number and a total count, as plain settable properties.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class EmailThreadList : IEmailThreadList
    {
        public System.Collections.Generic.IList<IEmail> List { get; set; }
        public int PageNumber { get; set; }
        public int TotalCount { get; set; }
    }
}
