/*
 * Keeps business outcome nodes in order in an array that is never changed in place: each append or
 * prepend copies it into a list, inserts the node, and replaces the array with a new one that is
 * one element longer. Enumeration runs over a snapshot copy, so adding nodes during a loop does
 * not disturb that loop.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    internal class BusinessOutcomeList : IBusinessOutcomeList, IEnumerable<IBusinessOutcomeNode>, System.Collections.IEnumerable
    {
        public IBusinessOutcomeNode[] businessOutcomeNodes = new IBusinessOutcomeNode[] { };

        public int Count
        {
            get
            {
                return ((IEnumerable<IBusinessOutcomeNode>)this.businessOutcomeNodes).Count();
            }
        }

        /// <summary>
        /// An index at or beyond Count gives null instead of throwing, while a negative index still
        /// reaches the array and throws.
        /// </summary>
        public IBusinessOutcomeNode Get(int index)
        {
            if (index < this.Count)
            {
                return this.businessOutcomeNodes[index];
            }

            return null;
        }

        public void Add(IBusinessOutcomeNode node)
        {
            var list = new List<IBusinessOutcomeNode>(this.businessOutcomeNodes);
            list.Add(node);
            this.businessOutcomeNodes = list.ToArray();
        }

        public void AddFirst(IBusinessOutcomeNode node)
        {
            var list = new List<IBusinessOutcomeNode>(this.businessOutcomeNodes);
            list.Insert(0, node);
            this.businessOutcomeNodes = list.ToArray();
        }

        public IEnumerator<IBusinessOutcomeNode> GetEnumerator()
        {
            return new List<IBusinessOutcomeNode>(this.businessOutcomeNodes).GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator();
        }
    }
}
