/*
 * Three outcome states for deleting an address, numbered from zero.
 */
namespace Dortarix.QuareVex.General
{
    public enum AddressDeletedState
    {
        Valid,
        Failed,
        Discarded
    }
}
