using System;
using System.Diagnostics.CodeAnalysis;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Supervisor Event Value
    /// </summary>
    [Serializable]
    public class SupervisorEventValue : CommonEventValue, ISupervisorEventValue
    {
        private readonly ISupervisor supervisor;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="supervisor"></param>
        public SupervisorEventValue(ISupervisor supervisor)
        {
            this.supervisor = supervisor;
        }

        /// <summary>
        /// Gets a Supervisor Object
        /// </summary>
        public ISupervisor Supervisor
        {
            get { return supervisor; }
        }
    }
}
