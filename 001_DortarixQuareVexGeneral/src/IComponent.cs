/*
 * Component identity and addresses: URL arrays overall, split by IP version and split into private
 * and public, plus an instance name and a cluster flag.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface IComponent
	{	
		int ComponentID { get; }

		string[] URL { get; }
		string[] URLv4 { get; }
		string[] URLv6 { get; }
        string Instance { get; }
		bool IsCluster { get; }
        string[] PrivateURL { get; }
        string[] PublicURL { get; }
	}

}
