/*
 * Thread preview holding two settable slices, HistoryList and RuntimeList.
 */
namespace Dortarix.QuareVex.General
{
    public interface IEmailThreadPreview
    {
        IEmailThreadListPreview HistoryList { get; set; }
        IEmailThreadListPreview RuntimeList { get; set; }
    }
}
