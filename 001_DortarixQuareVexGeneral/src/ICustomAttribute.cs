/*
 * Read-only description and category strings that describe a custom attribute.
 */
namespace Dortarix.QuareVex.General
{
    public interface ICustomAttribute
    {
        string Description { get; }
        string Category { get; }
    }
}
