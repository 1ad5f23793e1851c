using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents the event of an Instance State changed
    /// </summary>
    [Serializable]
    public class InstanceStateEventValue : CommonEventValue, IInstanceStateEventValue
    {
        private readonly InstanceState instanceState;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="instanceState"></param>
        /// <param name="instanceName"></param>
        public InstanceStateEventValue(InstanceState instanceState, string instanceName)
        {
            this.instanceState = instanceState;
            InstanceName = instanceName;
        }

        /// <summary>
        /// Gets the Instance State
        /// </summary>
        public InstanceState InstanceState
        {
            get { return instanceState; }
        }

        /// <summary>
        /// Gets the Instance Name
        /// </summary>
        public string InstanceName { get; private set; }
    }
}
