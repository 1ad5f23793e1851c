/*
 * Read-only forward reason: a prefix string, a Disconnect flag and an OutcomeReasons value.
 */
namespace Dortarix.QuareVex.General
{
    public interface IForwardReason
    {
        string Prefix { get; }
        bool Disconnect { get; }
        OutcomeReasons OutcomeReason { get; }
    }

}
