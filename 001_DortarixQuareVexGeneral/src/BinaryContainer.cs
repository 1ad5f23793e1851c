/*
 * Holds an object as a byte array written by BinaryFormatter in the constructor, and turns the
 * bytes back into an object the first time Value is read, keeping that result for later reads.
 * When the container itself is serialized, only the byte array is stored, so after deserialization
 * the object is rebuilt lazily on the next read.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// BinaryContainer Class
    /// </summary>
    [Serializable]
    public class BinaryContainer
    {        
        /// <summary>
        /// Binary Container Constructor
        /// </summary>
        /// <param name="obj">object.</param>
        public BinaryContainer(object obj)
        {
            // A null argument leaves _value null, so Value returns null.
            var ms = new MemoryStream();
            if (obj != null)
            {
                // Type information is written only where needed, and assemblies are named in
                // simple form without version details.
                var binFm = new BinaryFormatter
                {
                    TypeFormat = FormatterTypeStyle.TypesWhenNeeded,
                    AssemblyFormat = FormatterAssemblyStyle.Simple
                };

                binFm.Serialize(ms, obj);
                ms.Close();
                this._value = ms.ToArray();
            }
        }

        private readonly byte[] _value;
        [NonSerialized]
        private Object _realvalue;

        /// <summary>
        /// Get object.
        /// </summary>
        public object Value
        {
            get
            {
                // Returns the cached object once it has been deserialized. A null result from
                // deserialization is not cached, so it is decoded again on the next read.
                if (this._realvalue != null)
                {
                    return _realvalue;
                }

                if (this._value == null)
                {
                    return null;
                }

                // An empty array is treated like missing data and yields null.
                if (this._value.Length == 0)
                {
                    return null;
                }

                var ms = new MemoryStream(this._value, false);
                var binFm = new BinaryFormatter();

                this._realvalue = binFm.Deserialize(ms);

                ms.Close();
                return this._realvalue;
            }
        }
    }       
}
