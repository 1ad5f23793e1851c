/*
 * Command execution types; Sql is the only member, valued 160.
 */
namespace Dortarix.QuareVex.General
{
	public enum CommandExecuteType
	{
		Sql						= 160
    }
}
