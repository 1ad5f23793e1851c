namespace Dortarix.QuareVex.General.Storage.Location
{
    /// <summary>
    /// The entity through which a location storage reconfigurator hears of location changes.
    /// </summary>
    public interface ILocationStorageReconfiguratorEntity : IEntity
    {
    }
}
