
/*
 * Settable Facebook page settings: page name, app ID and secret, token, and a flag for receiving
 * instant messages.
 */
namespace Dortarix.QuareVex.General
{
    public interface IFacebookData : IMessageData, IData
    {
        string PageName { get; set; }
        string AppID { get; set; }
        string AppSecret { get; set; }
        string Token { get; set; }
        bool ReceiveIM { get; set; }
    }

}
