/*
 * Message data that extends IData with a settable account ID and threshold.
 */
namespace Dortarix.QuareVex.General
{
    public interface IMessageData : IData
    {

        int AccountID { get; set; }

        int Threshold { get; set; }

    }

}
