using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>The criteria of a statistical data provider, in the order they were added.</summary>
  [Serializable]
  public class SDPQueryCriteriaList : ISDPQueryCriteriaList
  {
    private readonly List<ISDPQueryCriteria> criteria = new List<ISDPQueryCriteria>();

    public int Count
    {
      get { return criteria.Count; }
    }

    public ISDPQueryCriteria this[int index]
    {
      get { return criteria[index]; }
      set { criteria[index] = value; }
    }

    public void Add(ISDPQueryCriteria item)
    {
      criteria.Add(item);
    }

    public void Clear()
    {
      criteria.Clear();
    }

    /// <summary>A copy holding copies of the criteria.</summary>
    public object Clone()
    {
      var copy = new SDPQueryCriteriaList();
      foreach (ISDPQueryCriteria item in criteria)
      {
        copy.Add((ISDPQueryCriteria)item.Clone());
      }
      return copy;
    }
  }
}
