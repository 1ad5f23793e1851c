using System;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// Summary description for SessionSkill.
    /// </summary>
    [Serializable]
    public class SessionSkill : ISessionSkill
    {
        /// <summary>
        /// The SkillId of this skill
        /// </summary>
        private int skillId;
        /// <summary>
        /// The Minimum level required by this session to the skill.
        /// </summary>
		private double minimumLevel;
        /// <summary>
        /// The Weight of this skill. Sesions with higher Weights have higher priority
        /// </summary>
        private double weight;

        /// <summary>
        /// Name of the skill, by default is Empty.
        /// It is used to dispatch to an skill named based. Is necessary to confirm if the
        /// skill exists.
        /// </summary>
        private string name;

        /// <summary> 
        /// Constructor for a skill identified by name
        /// </summary>
        public SessionSkill(string name, double skillMinimumLevel, double skillWeight)
        {
            this.skillId = -1;
            this.name = name;
            this.minimumLevel = skillMinimumLevel;
            this.weight = skillWeight;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="skillId">skill guid</param>
        /// <param name="skillMinimumLevel">Minimum level required for the session for this skill</param>
        /// <param name="skillWeight">Weight of the skill. Used to calculate priorities.</param>
        public SessionSkill(int skillId, double skillMinimumLevel, double skillWeight)
        {
            this.skillId = skillId;
            this.name = string.Empty;
            this.minimumLevel = skillMinimumLevel;
            this.weight = skillWeight;
        }

        /// <summary>
        /// Gets and sets SkillId
        /// </summary>
        public int SkillId 
        { 
            get { return skillId; } 
            set { skillId = value; }
        }

        /// <summary>
        /// Gets and sets Skill Name
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

		/// <summary>
		/// Gets MinimumLevel
		/// </summary>
        public double MinimumLevel
        {
            get { return minimumLevel; }
        }

        /// <summary>
        /// Gets Weight
        /// </summary>
        public double Weight
        {
            get { return weight; }
        }

        /// <summary>
        /// Overrides ToString
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return "SkillId:" + skillId + "Name:" + name + ",Min:" + minimumLevel + ",Weight:" + weight;
        }
    }
}
