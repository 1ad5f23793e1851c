using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents the event of the System State changed
    /// </summary>
    [Serializable]
    public class SystemStateEventValue : CommonEventValue, ISystemStateEventValue
    {
        /// <summary>
        /// Constructor that suports a variable of System State type
        /// </summary>
        /// <param name="systemState"></param>
        public SystemStateEventValue(SystemState systemState)
        {
            SystemState = systemState;
        }

        /// <summary>
        /// Gets the real value of the System State
        /// </summary>
        public SystemState SystemState { get; private set; }
    }
}
