/*
 * Defines serializable carriers used when queueing and routing work. They cover a queue context
 * with priority, skills, required agent and scheduling values, along with system identity info,
 * task counters and a time-service factor. The queue context constructors chain inward to a
 * private constructor that sets NoEarlyMedia to true, then to one that supplies an empty skill
 * list when none is given. Each outer layer validates priority and adds its own values. Priority
 * stays within 0 to 1 both at construction and through its setter.
 */
namespace Dortarix.QuareVex.General
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Net;
    using System.Runtime.Remoting.Channels;
    using Dortarix.Tools;
    using Dortarix.QuareVex.General.Remoting;
    using Dortarix.QuareVex.General.Statistics;

    #region Serialization objects

    [Serializable]
    public class QueueContext : IQueueContext
    {
        /// <summary>
        /// Builds a new context on each read: empty skill list, priority 0, no required agent, site
        /// -1 and NoEarlyMedia true.
        /// </summary>
        public static QueueContext DefaultContext
        {
            get
            {
                return new QueueContext((ISessionSkillList)null);
            }
        }

        /// <summary>
        /// A null skill list is replaced with an empty one, so Skills is not null right after any
        /// constructor.
        /// </summary>
        private QueueContext(ISessionSkillList skills)
            : this()
        {
            if (skills == null)
            {
                Skills = new Dortarix.QuareVex.General.Serialization.SessionSkillList();

            }
            else
            {
                Skills = skills;
            }
        }

        /// <summary>
        /// Base of every chain: NoEarlyMedia starts true, and later constructors change it only
        /// when given a value.
        /// </summary>
        private QueueContext()
        {
            NoEarlyMedia = true;
        }

        public QueueContext(double priority, ISessionSkillList skills)
            : this(skills)
        {
            // NaN needs its own test because both comparisons are false for NaN; for example 1.5,
            // -0.1 and NaN throw, while 0 and 1 pass.
            if (priority > 1 || priority < 0 || Double.IsNaN(priority))
            {
                throw new ArgumentOutOfRangeException("priority", String.Format("Value '{0}' must between 0 and 1", priority));
            }

            _priority = priority;
        }

        /// <summary>
        /// Required-agent form without skills, so skills default to an empty list.
        /// </summary>
        public QueueContext(Double priority, int requiredAgentID)
            : this((ISessionSkillList)null)
        {
            if (priority > 1 || priority < 0 || Double.IsNaN(priority))
            {
                throw new ArgumentOutOfRangeException("priority", String.Format("Value '{0}' must between 0 and 1", priority));
            }

            _priority = priority;
            _requiredAgentID = requiredAgentID;
        }

        public QueueContext(Double priority, int requiredAgentID, ISessionSkillList skills)
            : this(priority, skills)
        {
            this._requiredAgentID = requiredAgentID;
        }

        public QueueContext(Double priority, int requiredAgentID, ISessionSkillList skills, int siteID)
            : this(priority, requiredAgentID, skills)
        {
            this._siteID = siteID;
        }

        /// <summary>
        /// rescheduleDate defaults to null when omitted.
        /// </summary>
        public QueueContext(Double priority, int requiredAgentID, String requiredAgentExtension, ISessionSkillList skills, int siteID, bool noEarlyMedia, DateTime? rescheduleDate = null)
            : this(priority, requiredAgentID, skills, siteID)
        {
            this.AgentExtension = requiredAgentExtension;
            this.NoEarlyMedia = noEarlyMedia;
            this.RescheduleDate = rescheduleDate;
        }

        /// <summary>
        /// Passes null for the reschedule date up the chain and then sets it here, giving the same
        /// result as passing it directly. listPriority is written to the field, so the ListPriority
        /// setter's range check does not run for it.
        /// </summary>
        public QueueContext(Double priority, int requiredAgentID, String requiredAgentExtension, ISessionSkillList skills, int siteID, bool noEarlyMedia, DateTime? rescheduleDate, int? tslValue, short listPriority)
            : this(priority, requiredAgentID, requiredAgentExtension, skills, siteID, noEarlyMedia, null)
        {
            this.RescheduleDate = rescheduleDate;
            this.TSLValue = tslValue;
            this._listPriority = listPriority;
        }

        public QueueContext(Double priority, int requiredAgentID, ISessionSkillList skills, bool noEarlyMedia)
            : this(priority, requiredAgentID, skills)
        {
            this.NoEarlyMedia = noEarlyMedia;
        }

        public QueueContext(Double priority, int requiredAgentID, ISessionSkillList skills, bool noEarlyMedia, int? tslValue)
            : this(priority, requiredAgentID, skills, noEarlyMedia)
        {
            this.TSLValue = tslValue;
        }

        public QueueContext(Double priority, int requiredAgentID, ISessionSkillList skills, bool noEarlyMedia, DateTime? rescheduleDate, int? tslValue)
            : this(priority, requiredAgentID, skills, noEarlyMedia)
        {
            this.RescheduleDate = rescheduleDate;
            this.TSLValue = tslValue;
        }

        /// <summary>
        /// True only for positive IDs; the default 0 means no agent is required.
        /// </summary>
        public bool IsRequiredAgent
        {
            get
            {
                return _requiredAgentID > 0;
            }
        }

        /// <summary>
        /// A cascade applies when the name is neither null nor empty.
        /// </summary>
        public bool IsCascadeOrder
        {
            get
            {
                return !String.IsNullOrEmpty(_cascadeName);
            }
        }

        private String _cascadeName = null;
        private double _priority;
        private int _requiredAgentID = 0;
        private DateTime? _rescheduleDate = null;
        private int? _tslValue = null;
        private short _listPriority = 0;

        #region properties

        public double Priority
        {
            get
            {
                return this._priority;
            }
            set
            {
                if (value > 1 || value < 0 || Double.IsNaN(value))
                {
                    throw new ArgumentOutOfRangeException("Priority", String.Format("Value '{0}' must between 0 and 1", value));
                }

                this._priority = value;
            }
        }


        public short ListPriority
        {
            get
            {
                return this._listPriority;
            }
            set
            {
                // Accepts 0 through 255, the byte range, even though the value is stored as short;
                // for example 256 or -1 throw.
                if (value > byte.MaxValue || value < byte.MinValue)
                {
                    throw new ArgumentOutOfRangeException("ListPriority", String.Format("Value '{0}' must between 0 and 255", value));
                }

                this._listPriority = value;
            }
        }

        public int RequiredAgentID
        {
            get
            {
                return _requiredAgentID;
            }
            set
            {
                _requiredAgentID = value;
            }
        }

        public String AgentExtension { get; set; }

        public ISessionSkillList Skills { get; set; }

        public String CascadeOrder
        {
            get { return _cascadeName; }
            set { _cascadeName = value; }
        }

        /// <summary>
        /// Stays -1 unless a constructor taking siteID or the setter changes it.
        /// </summary>
        private int _siteID = -1;

        public int SiteID
        {
            get
            {
                return _siteID;
            }
            set
            {
                _siteID = value;
            }
        }

        public bool NoEarlyMedia { get; set; }

        public DateTime? RescheduleDate
        {
            get
            {
                return this._rescheduleDate;
            }
            set
            {
                this._rescheduleDate = value;
            }
        }

        public int? TSLValue
        {
            get
            {
                return _tslValue;
            }

            set
            {
                _tslValue = value;
            }
        }

        #endregion
    }
    #endregion

    #region System ID

    /// <summary>
    /// Entity type with its address list and system ID; ToString prints NULL in place of a missing
    /// ID.
    /// </summary>
    [Serializable]
    public class SystemIDInfo
    {
        /// <summary>
        /// Addresses and ID start null and can be filled later through SetAddresses and
        /// SetSystemID.
        /// </summary>
        public SystemIDInfo(EntityType entityType)
            : this(entityType, null, null)
        {
        }

        public SystemIDInfo(EntityType entityType, List<string> ipAddress, string systemID)
        {
            this.EntityType = entityType;

            this.IPAddress = ipAddress;
            this.SystemID = systemID;
        }

        public SystemIDInfo(EntityType entityType, List<string> ipAddress, string systemID, string errorMessage)
        {
            this.EntityType = entityType;

            this.IPAddress = ipAddress;
            this.SystemID = systemID;
            this.ErrorMessage = errorMessage;
        }

        public EntityType EntityType { get; private set; }
        public List<string> IPAddress { get; private set; }
        public string SystemID { get; private set; }
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Stores the list reference as given, so later changes to that list show here.
        /// </summary>
        public void SetAddresses(List<string> ipAddress)
        {
            this.IPAddress = ipAddress;
        }

        public void SetSystemID(string systemID)
        {
            this.SystemID = systemID;
        }

        public override string ToString()
        {
            return String.Format("{0} - {1}", EntityType, (SystemID ?? "NULL"));
        }
    }
    #endregion

    #region General Classes

    /// <summary>
    /// Counts of started and ended tasks alongside an exception field.
    /// </summary>
    [Serializable]
    public class Tasks
    {
        public int StartedTasks;
        public int EndedTasks;
        public System.Exception Exception;
    }

    #endregion

    #region RouterContext
    /// <summary>
    /// Immutable level and percentage pair; the constructor rejects negatives, so 0 is allowed, and
    /// neither value has an upper bound.
    /// </summary>
    public class TimeServiceFactor : ITimeServiceFactor
    {
        public TimeServiceFactor(int level, int percentage)
        {
            if (level < 0)
            {
                throw new ArgumentException("Level can't be lower than 0.", "level");
            }

            if (percentage < 0)
            {
                throw new ArgumentException("Percentage can't be lower then 0.", "percentage");
            }

            this.Level = level;
            this.Percentage = percentage;
        }

        #region ITimeServiceFactor Members

        public int Level { get; private set; }

        public int Percentage { get; private set; }

        #endregion

        /// <summary>
        /// For example, level 2 and percentage 80 give "TSF Level:2 Percentage:80".
        /// </summary>
        public override string ToString()
        {
            return "TSF Level:" + this.Level + " Percentage:" + this.Percentage;
        }
    }
    #endregion
}
