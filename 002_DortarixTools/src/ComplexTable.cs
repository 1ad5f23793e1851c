using System.Collections.Generic;
using System.Collections.Specialized;
using System.Runtime.InteropServices;
using Dortarix.Tools.Xml;

namespace Dortarix.Tools
{
	/// <summary>
	/// Indexes a set of objects on two different keys at the same time. Similar to Hashtable
	/// but on two keys and having faster multiple access to the same object.
	/// This class is the same as <see cref="ComplexTable{FirstKeyType, SecondKeyType, AuxObjectType, ObjectType}"/>
	/// using only one ObjectType for both Auxiliar Object and main Object. Use the other GenericClass if you need to
	/// have a main object with multiple auxiliar objects
	/// </summary>
	[ComVisible(false)]
	public class ComplexTable<FirstKeyType, SecondKeyType, ObjectType> : ComplexTable<FirstKeyType, SecondKeyType, ObjectType, ObjectType>
		where ObjectType : class
	{
	}

	/// <summary>
	/// Indexes a set of objects on two different keys at the same time. Similar to Hashtable
	/// but on two keys and having faster multiple access to the same object.
	/// This class can perform lookups using two objects AuxObjectType and ObjectType. If you need to use only one object
	/// for both Auxiliar and Object types, you should use the other GenericClass
	/// </summary>
	[ComVisible(false)]
	public class ComplexTable<FirstKeyType, SecondKeyType, AuxObjectType, ObjectType> where AuxObjectType : class where ObjectType : class
	{
		#region Protected members

		/// <summary>
		/// Internal hashtable.
		/// </summary>
		protected Dictionary<FirstKeyType, Node<SecondKeyType, AuxObjectType, ObjectType>> _hash = new Dictionary<FirstKeyType, Node<SecondKeyType, AuxObjectType, ObjectType>>();

		#endregion

		#region Public methods

		/// <summary>
		/// Builds a new ComplexTable with initial size of 10.
		/// </summary>
		public ComplexTable()
		{
			// initial size of 10
			_hash = new Dictionary<FirstKeyType, Node<SecondKeyType, AuxObjectType, ObjectType>>(10);
		}

		/// <summary>
		/// Adds an object to the index in position 'firstKey' and 'secondKey'
		/// </summary>
		/// <param name="firstKey">first key of the object passed in obj</param>
		/// <param name="secondKey">second key of the object passed in obj</param>
		/// <param name="obj">object to be hashed on the ComplexTable</param>
		public virtual void Add(FirstKeyType firstKey, SecondKeyType secondKey, ObjectType obj)
		{
			// get node pointed by first index
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			// if node doesnt exist, create a instance of it
			if (node == null)
			{
				node = new Node<SecondKeyType, AuxObjectType, ObjectType>();
			}

			//update node hashtable
			node.myHash.Add(secondKey, obj);

			//update hashtable
			_hash[firstKey] = node;
		}

		/// <summary>
	    /// Accesses the auxiliar object of the node with firstKey='firstKey'
	    /// </summary>
	    public AuxObjectType this[FirstKeyType firstKey]
	    {
		    get
		    {
				Node<SecondKeyType, AuxObjectType, ObjectType> node;
			    _hash.TryGetValue(firstKey, out node);
				
			    if (node != null)
			    {
					return node.myObject;
			    }

			    return null;
		    }
		    set
		    {
				Node<SecondKeyType, AuxObjectType, ObjectType> node;
			    _hash.TryGetValue(firstKey, out node);

				// if node is not present, create a new one
			    if (node != null)
			    {
					node.myObject = value;
			    }
			    else
			    {
				    node = new Node<SecondKeyType, AuxObjectType, ObjectType> {myObject = value};
				    _hash[firstKey] = node;
			    }
		    }
	    }

		/// <summary>
		/// Accesses an object in the index with firstKey='firstKey' and secondKey='secondKey'
		/// </summary>
		public ObjectType this[FirstKeyType firstKey, SecondKeyType secondKey]
		{
			get
			{
				Node<SecondKeyType, AuxObjectType, ObjectType> node;
				_hash.TryGetValue(firstKey, out node);

				if (node != null)
				{
					ObjectType objectType;
					node.myHash.TryGetValue(secondKey, out objectType);
					return objectType;
				}

				return null;
			}
			set
			{
				Node<SecondKeyType, AuxObjectType, ObjectType> node;
				_hash.TryGetValue(firstKey, out node);

				// check if node pointed by firstkey exits
				if (node == null)
				{
					node = new Node<SecondKeyType, AuxObjectType, ObjectType>();
					_hash[firstKey] = node;

				}

				node.myHash[secondKey] = value;
			}
		}

		/// <summary>
		/// Returns the object with first key 'firstKey' and second key 'secondKey'.
		/// </summary>
		public ObjectType GetObject(FirstKeyType firstKey, SecondKeyType secondKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			if (node != null)
			{
				ObjectType objectType;
				node.myHash.TryGetValue(secondKey, out objectType);
				return objectType;
			}

			return null;
		}
		/// <summary>
		/// Returns the ICollection of Objects with first key equal to 'firstKey'
		/// </summary>
		public ICollection<ObjectType> GetObjects(FirstKeyType firstKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			if (node != null)
			{
				return node.myHash.Values;
			}

			return null;
		}

		/// <summary>
		/// Returns the ICollection of Keys with first key equal to 'firstKey'
		/// </summary>
		public ICollection<SecondKeyType> GetKeys(FirstKeyType firstKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			if (node != null)
			{
				return node.myHash.Keys;
			}
			return null;
		}

		/// <summary>
		/// Returns the ICollection of first keys of the ComplexTable
		/// </summary>
		public ICollection<FirstKeyType> GetKeys()
		{
	    	return _hash.Keys;
		}

		/// <summary>
		/// Removes all objects in the position 'firstKey'.
		/// </summary>
		public void Remove(FirstKeyType firstKey)
		{
			_hash.Remove(firstKey);
		}

		/// <summary>
		/// Removes the specified object on the hashtable from the specified keys.
		/// <para> This call will remove the node that 'secondKey' is present on the hashtable of the first key pointed by 'firstKey'.</para>
		/// <para> If the node from 'firstKey' becomes empty, after the call of this method, the first key is removed.</para>
		/// </summary>
		public virtual void Remove(FirstKeyType firstKey, SecondKeyType secondKey)
		{
			Remove(firstKey, secondKey, true);
		}

		/// <summary>
		/// Removes the specified object on the hashtable from the specified keys.
		/// <para> This call will remove the node that 'secondKey' is present on the hashtable of the first key pointed by 'firstKey'.</para>
		/// <para> If the node from 'firstKey' becomes empty and 'removeFirstKey' is set, the first key is removed.</para>
		/// </summary>
		public virtual void Remove(FirstKeyType firstKey, SecondKeyType secondKey, bool removeFirstKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;

			// get node from first key
			_hash.TryGetValue(firstKey, out node);

			if (node != null)
			{
				// remove the element identified by second key
				node.myHash.Remove(secondKey);

				// if there is no more objects on both first and second key, remove first key
				if (node.myHash.Count == 0 & removeFirstKey)
				{
					_hash.Remove(firstKey);
				}
			}
		}

		/// <summary>
		/// Returns true if the position 'firstKey', 'secondKey' contains an element
		/// </summary>
		public bool Contains(FirstKeyType firstKey, SecondKeyType secondKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			return (node != null) && (node.myHash.ContainsKey(secondKey));
		}

		/// <summary>
		/// Returns true if the position 'firstKey' contains an element. Does not check the second hashtable for an element
		/// </summary>
		public bool Contains(FirstKeyType firstKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			return _hash.ContainsKey(firstKey);
		}
		
		/// <summary>
		/// Returns number of objects indexed by the first key
		/// </summary>
		public int Count()
		{
			return _hash.Count;
		}

		/// <summary>
		/// Returns number of element indexed by position 'firstKey'
		/// </summary>
		public int Count(FirstKeyType firstKey)
		{
			Node<SecondKeyType, AuxObjectType, ObjectType> node;
			_hash.TryGetValue(firstKey, out node);

			if (node != null)
			{
				return node.myHash.Count;
			}
			
			return 0;
		}

		/// <summary>
		/// Returns total number of elements indexed by two keys
		/// </summary>
		public int CountTotal()
		{
			int total = 0;

			foreach (Node<SecondKeyType, AuxObjectType, ObjectType> node in _hash.Values)
			{
				if (node != null && node.myHash != null)
				{
					total += node.myHash.Count;
				}
			}
			return total;
		}

		/// <summary>
		/// Clears the contents of the ComplexTable.
		/// </summary>
		public void Clear()
		{
			_hash.Clear();
		}

		/// <summary>
		/// Returns the Xml string with all elements of the ComplexTable.
		/// </summary>
		public string ToXml()
		{
			CXML xml = new CXML();
			NameValueCollection attribs = new NameValueCollection{{"count", _hash.Count.ToString() }};
			xml.BegTag("ComplexTable", attribs);
			foreach (FirstKeyType firstKey in _hash.Keys) 
			{
				Node<SecondKeyType, AuxObjectType, ObjectType> node = _hash[firstKey];

				if (node != null)
				{
					Dictionary<SecondKeyType, ObjectType> dictionary = node.myHash;
					NameValueCollection attrib = new NameValueCollection{{"count", dictionary.Count.ToString() }};
					xml.BegTag("TableFirstKey_" + firstKey, attrib);

					foreach (SecondKeyType secondKey in dictionary.Keys)
					{
						NameValueCollection attribs2 = new NameValueCollection();
						ObjectType objectType;
						dictionary.TryGetValue(secondKey, out objectType);

						attribs2.Add("key", secondKey.ToString());
						string value = "NULL";
						if (objectType != null) 
						{
							value = objectType.ToString();
						}
						xml.Tag("entry", attribs2, value, true);
					}
				}

				xml.EndTag("TableFirstKey_" + firstKey);
			}
			xml.EndTag("ComplexTable");

			return xml.XML();
		}
		#endregion

		#region Subclasses
		/// <summary>
		/// Auxiliar Node class for the ComplexTable hash
		/// </summary>
		/// <typeparam name="NSecondKeyType">second key for to hashtable</typeparam>
		/// <typeparam name="NAuxObjectType">node auxiliar object type</typeparam>
		/// <typeparam name="NObjectType">node object stored object type</typeparam>
		[ComVisible(false)]
		public class Node<NSecondKeyType, NAuxObjectType, NObjectType> where NAuxObjectType : class
		{
			public readonly Dictionary<NSecondKeyType, NObjectType> myHash;
			public NAuxObjectType myObject;

			public Node()
			{
				myObject = null;
				myHash = new Dictionary<NSecondKeyType, NObjectType>(10);
			}
		}
		#endregion
	}
}
