using System;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents an common event value for a by any Database parameter
    /// </summary>
    [Serializable]
    public class DBParameterChangedEventValue : CommonEventValue, IDBParameterChangedEventValue
    {
        /// <summary>
        /// DBParameterChangedEventValue presents any change in a Database parameter.
        /// </summary>
        /// <param name="key">Establishes the key of the Database parameter</param>
        /// <param name="_value">Defines the new value that will be assigned to the Database parameter</param>
        public DBParameterChangedEventValue(string key, string _value)
        {
            Key = key;
            Value = _value;
        }

        /// <summary>
        /// Gets the key of the Database parameter
        /// </summary>
        public string Key { get; private set; }

        /// <summary>
        /// Gets the value to be assignes to the Database parameter 
        /// </summary>
        public string Value { get; private set; }
    }
}
