/*
 * Email transfer event value that adds a LocationURL string to the base fields.
 */
namespace Dortarix.QuareVex.General
{
    public interface IEmailTransferEventValue : IEmailEventValue, ICommonEventValue
    {
        string LocationURL { get; }
    }
}
