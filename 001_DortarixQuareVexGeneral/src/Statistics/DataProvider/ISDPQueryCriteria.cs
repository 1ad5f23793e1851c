namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
	/// <summary>
	/// Parameter of a statistical data provider query.
	/// </summary>
	public interface ISDPQueryCriteria
	{
		// defined at SDPQueryParameter enum
		int Parameter { get; set; }

		// Single value of Int type
		int Value { get; set; }

		// Single value of any type
		object ObjValue { get; set; }

		string ValueName { get; set; }

		// Returns a copy of this object.
		object Clone();
	}

	/// <summary>
	/// Container for ISDPQueryCriteria objects.
	/// </summary>
	public interface ISDPQueryCriteriaList
	{
		int Count { get; }
		ISDPQueryCriteria this[int index] { get; set; }
		void Add(ISDPQueryCriteria criteria);
		/// <summary>
		/// Clone returns object, so callers cast the copy back to ISDPQueryCriteriaList.
		/// </summary>
		object Clone();
		void Clear();
	}
}
