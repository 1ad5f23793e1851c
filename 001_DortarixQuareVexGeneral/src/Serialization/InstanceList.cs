/*
 * Keeps IInstance objects in insertion order in an ArrayList, with count, append, indexed access
 * and enumeration.
 */
using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for InstanceList.
	/// </summary>
	[Serializable]
	public class InstanceList : IInstanceList, IEnumerable
	{
		public InstanceList()
		{
			list = new ArrayList();
		}

		public InstanceList(int capacity)
		{
			list = new ArrayList(capacity);
		}

		#region IList implementation
		public int Count
		{
			get { return list.Count; }
		}
		/// <summary>
		/// Returns the zero-based position of the added item; duplicates and null are accepted.
		/// </summary>
		public int Add(IInstance instance)
		{
			return list.Add(instance);
		}
		public IInstance this[int index]
		{
			get { return (IInstance)list[index]; }
			set { list[index] = value; }
		}
		#endregion

		#region IEnumerable implementation
		/// <summary>
		/// Enumerates the ArrayList directly, so items come back as object, and changing the list
		/// during enumeration makes the enumerator throw.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return list.GetEnumerator();
		}
		#endregion
        #region data members
        private ArrayList list;
        #endregion
    }
}
