/*
 * Describes a query time window as a kind plus up to two untyped values. Either value is -1 when
 * not supplied, and both are written to a SerializationInfo under fixed keys.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
  [Serializable()]
  public class QueryTimeWindow : IQueryTimeWindow {

    public QueryTimeWindow(TimeWindow type) {
      Type = type;
      // -1 marks the value as not supplied.
      Value = -1;
      Value1 = -1;
    }

    public QueryTimeWindow(TimeWindow type, object value) {
      Type = type;
      Value = value;
      Value1 = -1;
    }

    public QueryTimeWindow(TimeWindow type, object value, object value1) {
      Type = type;
      Value = value;
      Value1 = value1;
    }

    public TimeWindow Type { get; set; }

    public object Value { get; set; }

    public object Value1 { get; set; }

    /// <summary>
    /// Writes the three properties under "_type", "_value" and "_value1". Code reading them back
    /// must use these same keys.
    /// </summary>
    public void GetObjectData(SerializationInfo info) {
      info.AddValue("_type", Type);
      info.AddValue("_value", Value);
      info.AddValue("_value1", Value1);
    }
    
    /// <summary>
    /// With Value 15 and Value1 left at -1, the bracket part reads "[15 ; -1]" after the kind.
    /// </summary>
    public override string ToString() {
      return String.Format("{0}: [{1} ; {2}]", Type, Value, Value1);
    }
  
  }
}
