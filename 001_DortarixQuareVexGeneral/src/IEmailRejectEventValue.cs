/*
 * Email reject event value that adds only a LocationURL string to the base fields.
 */
namespace Dortarix.QuareVex.General
{
    public interface IEmailRejectEventValue : IEmailEventValue, ICommonEventValue
    {
        string LocationURL { get; }
    }
}
