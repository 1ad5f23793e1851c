#define CODE_ANALYSIS

using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Statistics.Serialization
{
    /// <summary>Statistics skills available</summary>
    [Serializable]
    public class StatisticsSkillsAvailable : IStatisticsSkillsAvailable
    {
        /// <summary>Constructor</summary>
        /// <param name="notReadyToAnswerException">Service error</param>
        public StatisticsSkillsAvailable(StatisticsException notReadyToAnswerException)
        {
            // This builds an error-only instance: AgentsReadySkillLevel stays null, and ToString
            // reports its count as 0.
            this.NotReadyToAnswerException = notReadyToAnswerException;
        }

        /// <summary>Constructor</summary>
        /// <param name="skillName">Skill name</param>
        /// <param name="agentsReady">Agents ready (key = Agent ID, value = Skill level)</param>
        /// <param name="minimumProficiency">Minimum skill proficiency level</param>
        /// <param name="maximumProficiency">Maximum skill proficiency level</param>
        /// <param name="notReadyToAnswerException">Service error</param>
        [SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters", Justification = "This is obsolete.")]
        [Obsolete(
            "Replace by  StatisticsSkillsAvailable(" +
            "string skillName, " +
            "Dictionary<int, double> agentsReadySkillLevel, " +
            "double minimumProficiency, double maximumProficiency).", 
            true)]
        public StatisticsSkillsAvailable(
            string skillName,
            System.Collections.Hashtable agentsReady,            
            double minimumProficiency,
            double maximumProficiency,
            StatisticsException notReadyToAnswerException)
        {
            // This constructor always throws NotSupportedException and is obsolete as an error.
            throw new NotSupportedException();
        }

        /// <summary>Constructor</summary>
        /// <param name="skillName">Skill name</param>
        /// <param name="agentsReadySkillLevel">Agents ready (key = Agent ID, value = Skill level)</param>
        /// <param name="minimumProficiency">Minimum skill proficiency level</param>
        /// <param name="maximumProficiency">Maximum skill proficiency level</param>
        public StatisticsSkillsAvailable(
            string skillName,
            IDictionary<int, double> agentsReadySkillLevel,
            double minimumProficiency,
            double maximumProficiency)
        {
            this.SkillName = skillName;
            // The map is copied, so later changes to the caller's dictionary are not seen. A null
            // map throws ArgumentNullException.
            this.AgentsReadySkillLevel = new Dictionary<int, double>(agentsReadySkillLevel);
            this.MinimumProficiency = minimumProficiency;
            this.MaximumProficiency = maximumProficiency;
        }

        /// <summary>Agents skill ready list (key = Agents ID, value = skill level)</summary>
        [SuppressMessage("Microsoft.Performance", "CA1822:MarkMembersAsStatic", Justification = "This property is marked as obsolete.")]
        [Obsolete("Replace AgentsReady by AgentsReadySkilLevel!", true)]
        public System.Collections.Hashtable AgentsReady
        {
            get
            {                
                // Always returns null. Read AgentsReadySkillLevel instead.
                return null;
            }
        }

        /// <summary>Agents skill ready list (key = Agents ID, value = skill level)</summary>
        public Dictionary<int, double> AgentsReadySkillLevel
        {
            get;
            private set;
        }
        
        /// <summary>Maximum proficiency level</summary>
        public double MaximumProficiency
        {
            get;
            private set;
        }

        /// <summary>Minimum proficiency level</summary>
        public double MinimumProficiency
        {
            get;
            private set;
        }

        /// <summary>Not ready to answer exception</summary>        
        public StatisticsException NotReadyToAnswerException
        {
            get;
            private set;
        }

        /// <summary>Skill name (i.e. English, Spanish, etc.)</summary>
        public string SkillName
        {
            get;
            private set;
        }


        #region Object ovverrides

        /// <summary>
        /// This gives a one-line summary of name, ready agent count and proficiency range, for
        /// example " [ Skill:English #AReady:3 MinProf:1 MaxProf:5 ]".
        /// </summary>
        public override string ToString()
        {
            return
                " [ Skill:" + this.SkillName +
                " #AReady:" + (this.AgentsReadySkillLevel == null ? 0 : this.AgentsReadySkillLevel.Count) +
                " MinProf:" + this.MinimumProficiency.ToString() +
                " MaxProf:" + this.MaximumProficiency.ToString() +
                " ]";
        }
        #endregion
    }
}
