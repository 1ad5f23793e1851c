/*
 * Skill identified only by its integer SkillID, with no other members.
 */
namespace Dortarix.QuareVex.General
{
    public interface ISkill
    {
        int SkillID { get; }
    }
}
