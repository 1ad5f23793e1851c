/*
 * Database roles, from system and provisioning to logging and data warehouse, each numbered from
 * its GeneralEvent member.
 */
namespace Dortarix.QuareVex.General
{
	public enum DatabaseType
	{
		System					=(int)GeneralEvent.DatabaseSystem,
		Provisioning			=(int)GeneralEvent.DatabaseProvisioning,
		Reporting				=(int)GeneralEvent.DatabaseReporting,
		OneProxyProvisioning	=(int)GeneralEvent.DatabaseOneProxyServiceProvisioning,
        Logging                 = (int)GeneralEvent.DatabaseLogging,
        DataWarehouse			= (int)GeneralEvent.DatabaseDataWarehouse
	}
}
