/*
 * A service ID paired with the ContactIdentifier values listed for it.
 */
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
	
	public interface IContactListIdentifer
	{
		int ServiceID { get; }
        IEnumerable<ContactIdentifier> Contacts { get; }
	}
}
