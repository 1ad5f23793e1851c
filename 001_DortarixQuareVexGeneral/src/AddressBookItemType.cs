/*
 * Lists the three kinds of entry an address book item can be.
 */
namespace Dortarix.QuareVex.General
{
    public enum AddressBookItemType { Agent, Service, Contact }
}
