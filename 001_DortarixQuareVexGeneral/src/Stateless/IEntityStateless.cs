/*
 * Operations on a given IEntity: ping, identity lookup, reading log files, and uploading logs with
 * a callback.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface IEntityStateless
	{
		void Ping(IEntity entity);

		EntityID GetEntityID(IEntity entity);

		LogFile[] GetLogs(IEntity entity);

		void UploadLogs(IEntity entity, LogFile[] logs, RemoteCallBackHandler cb);
	}
}
