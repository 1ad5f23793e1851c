/*
 * Read-only list of services with a count, indexed by int position.
 */
using Dortarix.QuareVex.General;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
	public interface IServiceList
	{
		int Count{get;}

		#region IServiceList Get Accesors.

		IService this[int index] {get; }

		#endregion IServiceList Get Accesors.
	}
}
