/*
 * A named DataSet that defines no tables of its own. Its tables come from whatever data is loaded
 * or deserialized into it.
 */
using System;
using System.Data;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Configuration parameters, as the base service returns them.
    /// </summary>
    [Serializable]
    public class ConfigurationParametersDS : DataSet
    {
        public ConfigurationParametersDS()
        {
            DataSetName = "ConfigurationParametersDS";
        }

        /// <summary>
        /// The base constructor restores the serialized schema and rows.
        /// </summary>
        protected ConfigurationParametersDS(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
