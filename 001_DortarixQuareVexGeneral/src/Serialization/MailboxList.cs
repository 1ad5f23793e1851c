/*
 * Holds IMailbox objects in an ArrayList, giving their count, append that returns the new index,
 * and indexed get and set.
 */
using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for MailboxList.
	/// </summary>
	[Serializable]
	public class MailboxList : IMailboxList
	{
		public MailboxList()
		{
			list = new ArrayList();
		}

		public MailboxList(int capacity)
		{
			list = new ArrayList(capacity);
		}

		#region IList implementation
		public int Count
		{
			get { return list.Count; }
		}
		public int Add(IMailbox mailbox)
		{
			return list.Add(mailbox);
		}
		/// <summary>
		/// The index must run from 0 to Count - 1; otherwise ArgumentOutOfRangeException is thrown.
		/// </summary>
		public IMailbox this[int index]
		{
			get { return (IMailbox)list[index]; }
			set { list[index] = value; }
		}
		#endregion
		#region Data members
		private ArrayList list;
		#endregion
	}
}
