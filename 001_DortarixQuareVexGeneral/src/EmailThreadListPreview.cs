/*
 * Holds a first email, a last email and a total count, with no logic of its own.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class EmailThreadListPreview : IEmailThreadListPreview
    {
        public IEmail First { get; set; }
        public IEmail Last { get; set; }
        public int TotalCount { get; set; }
    }
}
