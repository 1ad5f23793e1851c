/*
 * Holds one contact number with a flag saying whether it is internal and an optional display name;
 * properties are set only by the constructors and the class is marked serializable.
 */
using System;


namespace Dortarix.QuareVex.General
{
	[Serializable]
	public class ContactNumberDetail
	{
        public string Number { get; private set; }
        
        public bool IsInternalNumber { get; private set; }

        public string DisplayName { get; private set; }

		public ContactNumberDetail(String number, bool isInternal)
		{
            Number = number;
            IsInternalNumber = isInternal;
        }

        /// <summary>
        /// Chains to the two-argument constructor for number and flag, then sets DisplayName, which
        /// otherwise stays null.
        /// </summary>
        public ContactNumberDetail(String number, string displayName, bool isInternal)
            :this(number, isInternal)
        {
            DisplayName = displayName;
        }

	}
}
