/*
 * Named signature whose content is exposed as an HTML string.
 */
namespace Dortarix.QuareVex.General
{
    public interface ISignature
    {
        string Name { get; }
        string HTML { get; }
    }
}
