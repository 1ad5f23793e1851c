/*
 * Thread preview slice: the first and last IEmail and a total count.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
    public interface IEmailThreadListPreview
    {
        IEmail First { get; set; }
        IEmail Last { get; set; }
        int TotalCount { get; set; }
    }
}
