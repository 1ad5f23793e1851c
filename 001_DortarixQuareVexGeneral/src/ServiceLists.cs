/*
 * Pairs a service number with a collection of list numbers behind IServiceLists; the collection is
 * kept by reference, so later changes to it show through Lists.
 */
namespace Dortarix.QuareVex.General
{
    using System.Collections.Generic;

    public class ServiceLists : IServiceLists
    {
        #region Implementation of IServiceLists

        public int ServiceID { get; private set; }
        public ICollection<int> Lists { get; private set; }

        #endregion

        public ServiceLists(int serviceId, ICollection<int> lists)
        {
            ServiceID = serviceId;
            Lists = lists;
        }
    }
}
