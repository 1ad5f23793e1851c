/*
 * Data for a data interaction: IData plus a URL that can be set.
 */
namespace Dortarix.QuareVex.General
{
    public interface IDataInteractionData : IData
    {
        string URL { get; set; }
    }
}
