/*
 * Serializable configuration entry pairing a key with a value and an optional Advanced flag, all
 * fixed by the constructor.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class MediaConfigurationParameter
    {
        public string Key
        {
            get;
            private set;
        }

        public string Value
        {
            get;
            private set;
        }

        /// <summary>
        /// Nullable, so it can be true, false or unset.
        /// </summary>
        public bool? Advanced
        {
            get;
            private set;
        }
        
        public MediaConfigurationParameter(string key, string value, bool? advanced)
        {
            Key = key;
            Value = value;
            Advanced = advanced;
        }
    }
}
