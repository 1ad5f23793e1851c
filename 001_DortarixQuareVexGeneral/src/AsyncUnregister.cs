/*
 * Delegate that removes a subscriber's registration by its EntityID.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncUnregister(EntityID subscriber);
}
