/*
 * Component state snapshot: component ID, integer state code and host name.
 */
namespace Dortarix.QuareVex.General
{
    public interface IComponentState
    {	
        int ComponentID { get; }
        int State { get; }
        string HostName { get; }
	}
}
