/*
 * Per-ID key/value storage with untyped keys and values: add, read and remove.
 */
namespace Dortarix.QuareVex.General.Stateless 
{
	public interface IDataBagStateless
	{
		void AddData(int id, object key, object _value);
		object GetData(int id, object key);
		void RemoveData(int id, object key);
	}
}
