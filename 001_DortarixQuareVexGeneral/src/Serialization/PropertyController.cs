/*
 * Fronts an IPropertySet with an optional cache chosen by CacheType. NoCache forwards every read
 * and write. ReadCache keeps read values and writes changes through at once. FullCache keeps
 * values plus per-name dirty flags and sends changes only on Flush. The cache and dirty Hashtables
 * are created only when CacheType is set to a caching mode, or when they are copied or
 * deserialized, so that setter must run before any cached call.
 */
using System;
using System.Collections;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for PropertyController.
	/// </summary>
	[Serializable]
	public class PropertyController : ISerializable
	{
		#region Enums
		public enum CacheTypeType
		{
			NoCache,
			ReadCache,
			FullCache
		}
		#endregion
		#region Declarations
		/// <summary>
		/// Maps a property name to its last known value; it stays null until a caching mode is set.
		/// </summary>
		private Hashtable cache = null;

		internal CacheTypeType cacheType = CacheTypeType.NoCache;

		/// <summary>
		/// Maps a property name to true while its cached value is still unsent; used only in
		/// FullCache mode.
		/// </summary>
		private Hashtable dirty = null;

		/// <summary>
		/// GetObjectData does not write this field, so a deserialized controller has a null
		/// propertySet.
		/// </summary>
		internal IPropertySet propertySet = null;
		#endregion
		#region Empty Construction
		public static PropertyController Empty
		{
			get
			{
				return new PropertyController();
			}
		}
		#endregion
		#region Construction
		public PropertyController()
		{
		}

		public PropertyController(IPropertySet propertySet, params string[] propertiesToLoad)
		{
			this.propertySet = propertySet;
			this.LoadProperties(propertiesToLoad);
		}

		/// <summary>
		/// The new Hashtables let entries be added or removed independently of the source, but the
		/// values themselves are shared.
		/// </summary>
		public PropertyController(IPropertySet propertySet, PropertyController properties)
		{
			this.propertySet = propertySet;
			this.cacheType = properties.cacheType;
			switch (properties.cacheType)
			{
				case CacheTypeType.ReadCache:
					cache = new Hashtable(properties.cache);
					break;
				case CacheTypeType.FullCache:
					cache = new Hashtable(properties.cache);
					dirty = new Hashtable(properties.dirty);
					break;
			}
		}
		#endregion
		#region ISerializable Implementation
		protected PropertyController(SerializationInfo info, StreamingContext context)
		{
			cacheType = (CacheTypeType)info.GetValue("cacheType", typeof(CacheTypeType));
			switch (CacheType)
			{
				case CacheTypeType.ReadCache:
					cache = (Hashtable)info.GetValue("cache", typeof(Hashtable));
					break;
				case CacheTypeType.FullCache:
					cache = (Hashtable)info.GetValue("cache", typeof(Hashtable));
					dirty = (Hashtable)info.GetValue("dirty", typeof(Hashtable));
					break;
			}
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("cacheType", this.CacheType, typeof(CacheTypeType));
			info.AddValue("cache", cache, typeof(Hashtable));
			info.AddValue("dirty", dirty, typeof(Hashtable));
		}
		#endregion
		#region Public interface
		/// <summary>
		/// Does nothing in NoCache mode; otherwise it fetches the names from the property set,
		/// bypassing the cache, and stores the results.
		/// </summary>
		public void LoadProperties(params string[] propertiesToLoad)
		{
			if (cacheType == CacheTypeType.NoCache)
			{
				return;
			}
			this.GetProperties(true, propertiesToLoad);
		}

		/// <summary>
		/// Splits the table into name and value arrays in a single pass, so each name stays paired
		/// with its value; a key that is not a string makes the array conversion throw
		/// InvalidCastException.
		/// </summary>
		public void CacheProperties(Hashtable properties, bool dirtyFlg)
		{
			//unwrap data
			ArrayList names = new ArrayList();
			ArrayList values = new ArrayList();
			foreach (DictionaryEntry de in properties)
			{
				names.Add(de.Key);
				values.Add(de.Value);
			}
			CacheProperties((string[])names.ToArray(typeof(string)), values.ToArray(), dirtyFlg);
		}

		/// <summary>
		/// In ReadCache mode the values are only written through, and cached, when dirtyFlg is
		/// set. In FullCache mode each value is cached and marked with dirtyFlg.
		/// In NoCache mode nothing happens.
		/// </summary>
		public void CacheProperties(string[] properties, object[] values, bool dirtyFlg)
		{
			// An empty name array returns before the length check, so it never throws, even when
			// values is non-empty.
			if (properties.Length == 0)
			{
				return;
			}
			if (properties.Length != values.Length)
			{
				throw new ArgumentException("Properties to cache: #" + properties.Length + ", values given: #" + values.Length);
			}
			
			switch(cacheType)
			{
				case CacheTypeType.ReadCache:
					// Names a, b with values 1, 2 and dirtyFlg true cache a=1 and b=2 and send
					// both in one SetProperties call; with dirtyFlg false nothing changes. A
					// repeated name keeps its last value.
					int i = 0;
					Hashtable data = new Hashtable();
					foreach (string name in properties)
					{
						data[name] = values[i];
						if (dirtyFlg)
							cache[name] = values[i];
						i++;
					}
					if (dirtyFlg)
					{
						this.propertySet.SetProperties(data);
					}
					return;
				case CacheTypeType.FullCache:
					break;
				default:
					return;
			}
			
			//put values in cache (update dirty if needed)
			{
				int i = 0;
				foreach (string name in properties)
				{
					// Caching a=1 with dirtyFlg false stores a=1 and marks it clean, so Flush will
					// not send it.
					this.cache[name] = values[i];
					this.dirty[name] = dirtyFlg;
					i++;
				}
			}
		}

		/// <summary>
		/// In a caching mode the values count as changed: ReadCache writes them through at once,
		/// and FullCache marks them dirty for the next Flush.
		/// </summary>
		public void SetProperties(Hashtable properties)
		{
			switch (this.CacheType)
			{
				case CacheTypeType.NoCache:
					this.propertySet.SetProperties(properties);
					break;
				default:
					CacheProperties(properties, true);
					break;
			}
		}

		public object[] GetProperties(bool ignoreCache, params string[] propertiesToLoad)
		{
			if (propertiesToLoad.Length == 0)
			{
				return new object[0];
			}
			if (cacheType == CacheTypeType.NoCache)
			{
				return propertySet.GetProperties(ignoreCache, propertiesToLoad);
			}
			
			// A volatile property set is never queried here; a name missing from the cache comes
			// back as null, because the Hashtable indexer returns null for an absent key.
			if (this.propertySet.IsVolatile)
			{
				object[] values = new object[propertiesToLoad.Length];
				int i = 0;
				foreach (string name in propertiesToLoad)
				{
					values[i++] = cache[name];
				}
				return values;
			}
			
			object[] propertyValues = null;
			string[] propertyNames = null;
			
			if (ignoreCache)
			{
				//get properties
				propertyValues = propertySet.GetProperties(ignoreCache, propertiesToLoad);
				propertyNames = propertiesToLoad;
			}
			else
			{
				//get missing properties
			{
					ArrayList missingProperties = new ArrayList();
				foreach (string name in propertiesToLoad)
				{
					if (!cache.ContainsKey(name))
					{
						missingProperties.Add(name);
					}
				}

					if (missingProperties.Count > 0)
				{
						propertyNames = (string[])missingProperties.ToArray(typeof(string));
						// Only the missing names are fetched, and the array returned at the end
						// lines up with propertyNames rather than propertiesToLoad; asking for a
						// and b with a already cached returns one value, for b.
						propertyValues = propertySet.GetProperties(ignoreCache, propertyNames);
					}
					else
					{
						//everything is in the cache already
						propertyNames = null;
						propertyValues = null;

						//write back values that already in cache
						int count = 0;
						foreach (string name in propertiesToLoad)
						{
							if (cache.ContainsKey(name))
							{
								count++;
							}
						}

						if (count > 0)
						{
							propertyValues = new object[count];
							propertyNames = new string[count];
							int i = 0;
							foreach (string name in propertiesToLoad)
							{
								if (cache.ContainsKey(name))
								{
									propertyNames[i] = name;
									propertyValues[i] = cache[name];
									i++;
								}
							}
						}
						// Served from the cache: nothing was fetched, so no dirty flag changes.
						return propertyValues;
					}
				}
			}

			// The fetched values are cached, and a fetch resets their dirty flags.
			int j = 0;
			foreach (string name in propertyNames)
			{
				cache[name] = propertyValues[j];
				// A fetched name's dirty flag is cleared, so in FullCache mode any unflushed local
				// change to that name is replaced by the fetched value.
				if (CacheTypeType.FullCache == cacheType)
				{
					dirty[name] = false;
				}
				j++;
			}

			return propertyValues;
		}
		public void RefreshProperties()
		{
			switch (cacheType)
			{
				case CacheTypeType.NoCache:
					propertySet.RefreshProperties();
					break;
				default:
					// The keys are copied first because LoadProperties writes into the cache, and
					// a Hashtable cannot be enumerated while it is being changed.
					string[] keys = new string[cache.Count];
					cache.Keys.CopyTo(keys, 0);
					LoadProperties(keys);
					break;
			}
		}
		/// <summary>
		/// Only names flagged dirty are sent; they are then no longer dirty.
		/// </summary>
		public void Flush()
		{
			switch (cacheType)
			{
				case CacheTypeType.FullCache:
					//send dirty values
				{
					var data = new Hashtable();
					foreach (DictionaryEntry de in dirty)
					{
						if ((bool)de.Value)
						{
							data.Add(de.Key, cache[de.Key]);
						}
					}
					if (data.Count > 0)
					{
						propertySet.SetProperties(data);
						// Enumerating data rather than dirty lets the flags be reset without
						// changing the table being walked.
						foreach (DictionaryEntry de in data)
						{
							dirty[de.Key] = false;
						}
					}
					break;
				}
			}
			propertySet.FlushProperties();
		}
		#endregion
		#region Access to properties
		public object this[object key]
		{
			get
			{
				object val;
				var name = (string)key;
				switch (this.cacheType)
				{
					case CacheTypeType.NoCache:
						val = propertySet.GetProperty(name, false);
						break;
					default:
						// Ensures the name is cached, fetching it if absent, then reads it from
						// the cache; a key that is not a string throws InvalidCastException.
						GetProperties(false, name);
						val = cache[key];
						break;
				}
				return val;
			}
			set
			{
				var name = (string)key;
				switch (this.cacheType)
				{
					case CacheTypeType.NoCache:
						propertySet.SetProperty(name, value);
						break;
					default:
						// FullCache only marks the name dirty for Flush, while ReadCache also
						// writes the value through at once.
						cache[key] = value;
						switch (cacheType)
						{
							case CacheTypeType.FullCache:
								dirty[key] = true;
								break;
							default:
								propertySet.SetProperty(name, value);
								break;
						}
						break;
				}
			}
		}
		#endregion
		#region Properties
		public CacheTypeType CacheType
		{
			get { return cacheType; }
			set
			{
				// Any caching mode replaces both tables with fresh ones, even when the mode is
				// unchanged, so cached values and unflushed flags are dropped; NoCache leaves the
				// tables as they were.
				cacheType = value;
				switch (value)
				{
					case CacheTypeType.NoCache:
						break;
					default:
						cache = new Hashtable();
						if (CacheTypeType.FullCache == cacheType)
						{
							dirty = new Hashtable();
						}
						else
						{
							dirty = null;
						}
						break;
				}
			}
		}
		#endregion
		#region Collections interface
		public void Clear()
		{
			if (cacheType == CacheTypeType.NoCache)
			{
				return;
			}
			cache.Clear();
			ClearDirtyTable();
		}
		/// <summary>
		/// Keeps only the listed names. Each is read through the indexer, which can fetch names not
		/// yet cached, and names whose value is null are dropped. With a, b and c cached,
		/// Clear("a") leaves only a, and in FullCache mode a keeps its dirty flag.
		/// </summary>
		public void Clear(params string[] properties)
		{
			//create new cache
			var tmpCache = new Hashtable();
			var tmpDirty = (CacheTypeType.FullCache == cacheType) ? new Hashtable() : null;
			//fill tables
			foreach (string name in properties)
			{
				object val;
				if ((val = this[name]) != null)
				{
					tmpCache.Add(name, val);
					if (CacheTypeType.FullCache == cacheType)
					{
						tmpDirty[name] = dirty[name];
					}
				}
			}
			//switch to new caches
			cache = tmpCache;
			dirty = tmpDirty;
		}
		/// <summary>
		/// Only the flags are cleared: the cached values stay, but the next Flush sends none of
		/// them.
		/// </summary>
		public void ClearDirtyTable()
		{
			if (CacheTypeType.FullCache == cacheType)
			{
				dirty.Clear();
			}
		}
		#endregion
	}
}
