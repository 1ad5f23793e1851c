/*
 * Email done event value that adds a LocationURL string to the email event fields.
 */
namespace Dortarix.QuareVex.General
{
    public interface IEmailDoneEventValue : IEmailEventValue, ICommonEventValue
    {
        string LocationURL { get; }
    }
}
