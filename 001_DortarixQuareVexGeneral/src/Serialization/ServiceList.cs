using System;
using System.Collections;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Service List
	/// </summary>
	[Serializable]
	public class ServiceList : IServiceList
	{
		private ArrayList list;

		/// <summary>
		/// ctr
		/// </summary>
        public ServiceList()
        {		
			list = new ArrayList();
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="capacity"></param>
		public ServiceList(int capacity) 
		{
			list = new ArrayList(capacity);
		}

		/// <summary>
		/// Gets a number of elements added
		/// </summary>
		public int Count
		{
			get { return list.Count; }
		}


		/// <summary>
		/// Adds a new element
		/// </summary>
		/// <param name="service"></param>
		/// <returns></returns>
		public int Add(IService service)
		{
			return list.Add(service);
		}

		/// <summary>
		/// Gets or sets an element
		/// </summary>
		public IService this[int index]
		{
			get { return (IService)list[index]; }
			set { list[index] = value; }
		}
	}
}
