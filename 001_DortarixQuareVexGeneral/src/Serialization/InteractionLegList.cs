/*
 * Holds IInteractionLeg objects in an ArrayList with count, append and indexed access; unlike
 * InstanceList, it offers no enumeration.
 */
using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for InteractionLegList.
	/// </summary>
	[Serializable]
	public class InteractionLegList : IInteractionLegList
	{
		public InteractionLegList()
		{
			this.list = new ArrayList();
		}

		public InteractionLegList(int capacity)
		{
			this.list = new ArrayList(capacity);
		}

		#region IList implementation
		public int Count
		{
			get { return list.Count; }
		}
		/// <summary>
		/// Returns the new item's index; the indexer setter replaces an item but throws
		/// ArgumentOutOfRangeException for an index not below Count.
		/// </summary>
		public int Add(IInteractionLeg interactionLeg)
		{
			return list.Add(interactionLeg);
		}
		public IInteractionLeg this[int index]
		{
			get { return (IInteractionLeg)list[index]; }
			set { list[index] = value; }
		}
		#endregion
		#region Data members
		private readonly ArrayList list;
		#endregion
	}
}
