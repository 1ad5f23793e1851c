/*
 * Reads one named property of a service, found by ID, as an untyped object.
 */
namespace Dortarix.QuareVex.General.Stateless
{
	public interface IServiceDataStateless
	{
		object GetProperty(int serviceID, string propertyName); 
	}
}
