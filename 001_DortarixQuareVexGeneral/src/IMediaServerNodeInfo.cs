/*
 * Media server node: the node info plus media server types, a weight, a site ID and a location ID.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
	public interface IMediaServerNodeInfo : INodeInfo
	{
		MediaServerType[] MediaServerTypes { get; }
		int Weight { get; }
        int SiteID { get; }
        int LocationID { get; }
	}

}
