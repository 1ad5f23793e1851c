/*
 * Holds a set of StatisticsSkillsAvailable entries keyed by an int. It can render them all in one
 * string by chaining each entry's own ToString.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics skills available</summary>
    [Serializable]
    public class StatisticsSkillsAvailableList       
    {
        public StatisticsSkillsAvailableList() 
        {
            this.SkillsList = new Dictionary<int,StatisticsSkillsAvailable>();
        }

        public StatisticsSkillsAvailableList(
            IDictionary<int, StatisticsSkillsAvailable> list)
        {
            // The given dictionary is copied, so later changes to the caller's dictionary do not
            // show here; a null argument makes the Dictionary constructor throw.
            this.SkillsList = new Dictionary<int, StatisticsSkillsAvailable>(list);
        }

        /// <summary>Not ready to answer exception</summary>        
        public StatisticsException NotReadyToAnswerException
        {
            get;
            private set;
        }

        /// <summary>List of availabe skills</summary>
        public Dictionary<int, StatisticsSkillsAvailable> SkillsList
        {
            get;
            private set;
        }


        #region Object ovverrides

        public override string ToString()
        {
            string skillString = string.Empty;
            foreach (StatisticsSkillsAvailable skill in this.SkillsList.Values)
            {
                // Each entry is preceded by one space. Two skills give " [ Skill:A ... ] [ Skill:B
                // ... ]", and an empty list gives an empty string.
                skillString += " " + skill;
            }
            return skillString;
        }
        #endregion
    }
}
