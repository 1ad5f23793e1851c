/*
 * Bag keyed by object, with methods to add, read and remove a value by its key.
 */
namespace Dortarix.QuareVex.General
{
    public interface IDataBag
    {
        void AddData(object key, object _value);
        object GetData(object key);
        void RemoveData(object key);
    }

}
