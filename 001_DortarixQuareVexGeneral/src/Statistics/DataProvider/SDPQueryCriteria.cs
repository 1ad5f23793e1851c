using System;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>Class to represent the query criteria for a statistical data provider.</summary>
  [Serializable]
  public class SDPQueryCriteria : ISDPQueryCriteria
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="SDPQueryCriteria"/> class.
    /// </summary>
    /// <param name="parameter">The parameter.</param>
    /// <param name="value">The value.</param>
    public SDPQueryCriteria(int parameter, int value)
    {
      // Built from an int, so ObjValue stays null; Clone relies on that to choose this constructor
      // again.
      Parameter = parameter;
      Value = value;
      ValueName = string.Empty;
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="SDPQueryCriteria"/> class.
    /// </summary>
    /// <param name="parameter">The parameter.</param>
    /// <param name="value">The value.</param>
    public SDPQueryCriteria(int parameter, object value)
    {
      // Value keeps its default of 0 when an object value is given.
      Parameter = parameter;
      ObjValue = value;
      ValueName = string.Empty;
    }
        
    /// <summary>Gets or sets the obj value.</summary>
    /// <value>The obj value.</value>
    public object ObjValue
    {
      get;
      set;
    }

    /// <summary>Gets or sets the parameter.</summary>
    /// <value>The parameter.</value>
    public int Parameter
    {
      get;
      set;
    }

    /// <summary>Gets or sets the value.</summary>
    /// <value>The value.</value>
    public int Value
    {
      get;
      set;
    }

    /// <summary>Gets or sets the name of the value.</summary>
    /// <value>The name of the value.</value>
    public string ValueName
    {
      get;
      set;
    }

		/// <summary>
		/// Creates a new object that is a copy of the current instance.
		/// </summary>
		/// <returns>
		/// A new object that is a copy of this instance.
		/// </returns>
    public object Clone()
    {
      // A null ObjValue is taken to mean an int criterion. An object criterion's Value is not
      // carried over; ValueName is copied in both branches.
      if (ObjValue == null)
      {
        return new SDPQueryCriteria(Parameter, Value) { ValueName = ValueName };
      }
      // The ObjValue reference is shared with the copy, not duplicated.
      return new SDPQueryCriteria(Parameter, ObjValue) { ValueName = ValueName };
    }
  }
}
