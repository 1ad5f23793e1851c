/*
 * A Count, access by index and non-generic enumeration over IInstance values.
 */
using System.Collections;

namespace Dortarix.QuareVex.General
{
    public interface IInstanceList : IEnumerable
    {
        int Count { get; }
        IInstance this[int index] { get; }
    }


}
