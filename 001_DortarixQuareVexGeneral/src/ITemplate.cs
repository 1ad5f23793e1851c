/*
 * Named template whose content is exposed as an HTML string.
 */
namespace Dortarix.QuareVex.General
{
    public interface ITemplate
    {
        string Name { get; }
        string HTML { get; }
    }
}
