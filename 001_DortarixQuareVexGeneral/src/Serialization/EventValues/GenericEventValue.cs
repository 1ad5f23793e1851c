using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// Generic class
    /// </summary>
    [Serializable]
    public class GenericEventValue : CommonEventValue, IGenericEventValue
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="dummy"></param>
        public GenericEventValue(object dummy)
        {
            Dummy = dummy;
        }

        /// <summary>
        /// dummy implementation
        /// </summary>
        public object Dummy { get; private set; }
    }
}
