/*
 * Keeps named values in two dictionaries: Cache holds values already accepted, and Dirty holds
 * pending writes. Reads check Dirty before Cache, writes always land in Dirty, and FlushProperties
 * later moves Dirty into Cache and empties it. For example, setting "a" to 1 and then to 2 leaves
 * Cache a=1 and Dirty a=2, reads return 2, and a flush makes Cache a=2 with Dirty empty.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using System.Xml.XPath;
namespace Dortarix.QuareVex.General
{
    [Serializable]
    public class PropertySet : IPropertySet
    {
        public Dictionary<string, object> Cache { get; protected set; }
        public Dictionary<string, object> Dirty { get; protected set; }

        public PropertySet(IPropertySet propertySet)
        {
            // Copying takes the other set's dictionary objects, not copies of them, so writes or
            // flushes through either instance change both.
            if (propertySet != null)
            {
                Cache = propertySet.Cache;
                Dirty = propertySet.Dirty;
            }
            else
            {
                Cache = new Dictionary<string, object>();
                Dirty = new Dictionary<string, object>();
            }
        }

        public PropertySet()
        {
            Cache = new Dictionary<string, object>();
            Dirty = new Dictionary<string, object>();
        }

        #region Implementation of IPropertySet

        public virtual bool IsVolatile { get; set; }

        public virtual void SetProperty(string key, object value)
        {
            Dirty[key] = value;
            // Cache is seeded only the first time a key is written; later writes before a flush
            // leave the earlier Cache value in place.
            if (Cache.TryGetValue(key, out _) == false)
                Cache[key] = value;
        }

        public virtual object GetProperty(string property, bool ignoreCache = false)
        {
            // A key found in neither dictionary returns null, because TryGetValue outputs the
            // default value. A null key throws ArgumentNullException from Dictionary.
            if (Dirty.TryGetValue(property, out object value) == false)
                Cache.TryGetValue(property, out value);
            return value;
        }

        public virtual object[] GetProperties(params string[] properties)
        {
            return GetProperties(false, properties);
        }

        public virtual object[] GetProperties(bool ignoreCache, params string[] properties)
        {
            // Results keep the order of the requested names; an empty request gives an empty
            // array.
            var result = new object[properties.Length];
            int i = 0;
            foreach (var property in properties)
                result[i++] = GetProperty(property, ignoreCache);
            return result;
        }

        public virtual void SetProperties(Hashtable properties)
        {
            foreach (DictionaryEntry pair in properties)
                SetProperty(pair.Key.ToString(), pair.Value);
        }

        #endregion

        public void LoadProperties(params string[] properties)
        {
            GetProperties(properties);
        }

        public void LoadPropertiesFromExchange(params string[] properties)
        {
            GetProperties(true, properties);
        }

        public virtual void RefreshProperties()
        {
            // ToArray copies the keys before any lookup runs.
            LoadProperties(Cache.Keys.ToArray());
        }

        /// <summary>
        /// Writes the Dirty entries into Cache; they are then no longer dirty.
        /// </summary>
        public virtual void FlushProperties()
        {
            foreach (var pair in Dirty)
                Cache[pair.Key] = pair.Value;
            Dirty.Clear();
        }

        public virtual void FullPropertiesLoad()
        {
            throw new NotImplementedException();
        }

        public override string ToString()
        {
            var sb = new StringBuilder();
            sb.AppendLine("PropertySet - Cache:");
            foreach (var pair in Cache)
                sb.AppendLine($"{pair.Key}: {pair.Value} [{(pair.Value == null ? "null" : pair.Value.ToString())}]");
            sb.AppendLine("Dirty:");
            foreach (var pair in Dirty)
                sb.AppendLine($"{pair.Key}: {pair.Value} [{(pair.Value == null ? "null" : pair.Value.ToString())}]");
            return sb.ToString();
        }
    }
}
