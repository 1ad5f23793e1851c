/*
 * One session skill: ID, name, minimum level and weight, with ToString declared as a member.
 */
using Dortarix.Tools;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
	public interface ISessionSkill
	{
		#region SessionSkill Get Accesors.

		int SkillId {get;}

		string Name {get;}

		double MinimumLevel {get;}

		double Weight {get;}

		#endregion SessionSkill Get Accesors.

		string ToString();
	}
}
