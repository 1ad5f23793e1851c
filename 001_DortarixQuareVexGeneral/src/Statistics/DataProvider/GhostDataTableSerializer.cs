using System;
using System.Collections.Generic;
using System.Data;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>
  /// Carries a DataTable through BinaryFormatter as its name, its columns (name and type) and its
  /// rows' values, so that cells holding enums, [Serializable] classes or lists travel as they
  /// are. Load takes a table in; Save builds it again.
  /// </summary>
  [Serializable]
  public class GhostDataTableSerializer
  {
    private string tableName;
    private List<string> columnNames = new List<string>();
    private List<string> columnTypes = new List<string>();
    private List<object[]> rows = new List<object[]>();

    public void Load(DataTable table)
    {
      tableName = table.TableName;
      columnNames.Clear();
      columnTypes.Clear();
      rows.Clear();
      foreach (DataColumn column in table.Columns)
      {
        columnNames.Add(column.ColumnName);
        columnTypes.Add(column.DataType.AssemblyQualifiedName);
      }
      foreach (DataRow row in table.Rows)
      {
        rows.Add(row.ItemArray);
      }
    }

    public DataTable Save()
    {
      var table = new DataTable(tableName);
      for (int i = 0; i < columnNames.Count; i++)
      {
        table.Columns.Add(columnNames[i], Type.GetType(columnTypes[i], true));
      }
      foreach (object[] values in rows)
      {
        table.Rows.Add(values);
      }
      return table;
    }
  }
}
