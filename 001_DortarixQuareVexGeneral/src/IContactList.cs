/*
 * A Count plus access by index, which returns each contact entry as a string.
 */
namespace Dortarix.QuareVex.General
{
	public interface IContactList
	{
		int Count { get; }
		
		string Get(int index);
	}

}
