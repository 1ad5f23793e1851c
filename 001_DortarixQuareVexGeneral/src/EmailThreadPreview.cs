/*
 * Pairs two list previews, one for runtime and one for history, as settable properties.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class EmailThreadPreview : IEmailThreadPreview
    {
        public IEmailThreadListPreview RuntimeList { get; set; }
        public IEmailThreadListPreview HistoryList { get; set; }
    }
}
