/*
 * Read-only indexed list of IContactAddress with a Count; it offers no enumerator.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface IContactAddressList
	{
		int Count { get; }
		IContactAddress this[int index]	{ get; }		
	}

}
