using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
	/// <summary>
	/// Contact List Stop Event Value
	/// </summary>
    [Serializable]
    public class ContactListStopEventValue : Serialization.EventValues.CommonEventValue, IContactListStopEventValue
	{
		private int _serviceID;
        private int[] _listIDs;

		/// <summary>
		/// Constructor
		/// </summary>
		public ContactListStopEventValue(int serviceID, int[] listIDs)
		{
			_serviceID = serviceID;
			_listIDs = listIDs;
		}
		
		/// <summary>
		/// Gets ID of the Service
		/// </summary>
		public int ServiceID
		{
            [System.Diagnostics.DebuggerStepThrough()]
			get { return this._serviceID; }
		}

        /// <summary>
        /// Gets Array of list IDs
        /// </summary>
        public int[] ListIDs
        {
            [System.Diagnostics.DebuggerStepThrough()]
            get { return this._listIDs; }
        }
	}
}
