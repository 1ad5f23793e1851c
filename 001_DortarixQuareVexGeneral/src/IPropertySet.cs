/*
 * Property store with two string-keyed dictionaries, Cache and Dirty. It has single and batch
 * getters, where ignoreCache can bypass the cache. Setters, loaders, refresh, flush and full load
 * all work on the same keys.
 */
using System.Collections;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
    public interface IPropertySet
    {

        Dictionary<string, object> Cache { get; }

        Dictionary<string, object> Dirty { get; }

        bool IsVolatile {
            get; set;
        }

        void SetProperty(string key, object value);

        /// <summary>
        /// ignoreCache defaults to false, so a one-argument call passes false.
        /// </summary>
        object GetProperty(string property, bool ignoreCache = false);

        object[] GetProperties(params string[] properties);

        object[] GetProperties(bool ignoreCache, params string[] properties);

        void SetProperties(Hashtable properties);

        void LoadProperties(params string[] properties);

        void LoadPropertiesFromExchange(params string[] properties);

        void RefreshProperties();

        void FlushProperties();

        void FullPropertiesLoad();
    }
}
