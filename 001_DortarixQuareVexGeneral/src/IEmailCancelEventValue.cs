/*
 * Email cancel event value that adds one flag, AcceptTimeout, to the email event fields.
 */
namespace Dortarix.QuareVex.General
{
    public interface IEmailCancelEventValue : IEmailEventValue, ICommonEventValue
    {
        bool AcceptTimeout { get; }
    }
}
