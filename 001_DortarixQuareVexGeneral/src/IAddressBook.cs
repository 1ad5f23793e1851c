/*
 * Read-only contracts for an address book: an item count, access to items by index, and export as
 * a DataSet. Each item exposes a name, number, kind and transfer switches.
 */
using System.Data;

namespace Dortarix.QuareVex.General
{
	public interface IAddressBook
	{
		int Count
		{
			get;
		}

		IAddressBookItem this[int index]
		{
			get;
		}

		DataSet ToDataSet();
	}

    public interface IAddressBookItem
    {
        string Name { get; }
        string Number { get; }
        AddressBookItemType ItemType { get; }
        /// <summary>
        /// The underlying object, to be read together with ItemType.
        /// </summary>
        object Item { get; }
        bool EmailTransfer { get; }
        bool FacebookTransfer { get; }
        bool TwitterTransfer { get; }
        int ServiceType { get; }
        int ServiceState { get; }
    }
}
