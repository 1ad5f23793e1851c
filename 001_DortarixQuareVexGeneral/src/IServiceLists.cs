/*
 * Pairs one service ID with a collection of int list IDs.
 */
using System.Collections;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    public interface IServiceLists
    {

        int ServiceID { get; }

        ICollection<int> Lists { get; }

    }

}
