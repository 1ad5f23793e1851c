namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Marks the data of an interaction.
    /// </summary>
    public interface IData
    {
    }
}
