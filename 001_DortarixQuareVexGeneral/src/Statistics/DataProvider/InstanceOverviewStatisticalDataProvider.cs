using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>Class to be used to retrieve the data of the Instance Overview.</summary>
  [Serializable]
  public class InstanceOverviewStatisticalDataProvider : StatisticalDataProvider
  {
    /// <summary>
    /// The instance overview table type is fixed here; rows are later labelled by names rather than
    /// numeric IDs.
    /// </summary>
    public InstanceOverviewStatisticalDataProvider() : base(SDPDataTableType.InstanceOverviewSDPDT)
    { }

    /// <summary>Gets or sets the data provider names.</summary>
    /// <value>The data provider names.</value>
    public List<string> DataProviderNames { get; set; }

    /// <summary>
    /// Sets the SDP data into a ISDPDataTable with the instances descriptions in case it was not set.
    /// </summary>
    /// <returns>The ISDPDataTable prepared for the Instance Overview.</returns>
    public ISDPDataTable SetToInstancesSDPDataTable()
    {
      // The table is built first with the usual numeric IDs, then rebuilt by name when no explicit
      // row definition was given.
      ISDPDataTable sdpDataTable = SetToSDPDataTable();
      // With an explicit definition the rows set up by SetToSDPDataTable are kept and
      // DataProviderNames is ignored.
      if (RowsIDsDefinition == SDPRowsIDsDefinition.None)
      {
        // This replaces the integer ID column with a string column and discards the rows created
        // from the numeric IDs. DataProviderNames must not be null here, since InitializeRowsNames
        // enumerates it.
        sdpDataTable.InitializeRowsNames(DataProviderNames);
      }
      return sdpDataTable;
    }

    /// <summary>Gets a list with the valid variables for the current SDP.</summary>
    /// <returns>List with the valid variables.</returns>
    public override Dictionary<SDPVariable, bool> GetValidVariables()
    {
      // A fresh dictionary is returned on every call; its six keys must match the cases accepted
      // by CheckVariable.
      return new Dictionary<SDPVariable, bool> { 
				{SDPVariable.AgentsLoggedCount, true},
				{SDPVariable.StartedServicesCount, true},
        {SDPVariable.ActiveSessionsAudioVideoCount,true},
        {SDPVariable.ActiveSessionsCount,true},
        {SDPVariable.ActiveSessionsEMailCount,true},
        {SDPVariable.ActiveSessionsIMCount,true}
      };
    }

    /// <summary>Checks if the variable ir valid for the current SDP.</summary>
    /// <param name="variable">Variable to be checked.</param>
    /// <returns>Variable is valid or not.</returns>
    protected override bool CheckVariable(SDPVariable variable)
    {
      // These six variables are the only ones an instance overview accepts; each has an Int32
      // column type in SDPDataTable.
      switch (variable)
      {
        case SDPVariable.AgentsLoggedCount:
        case SDPVariable.StartedServicesCount:
        case SDPVariable.ActiveSessionsCount:
        case SDPVariable.ActiveSessionsAudioVideoCount:
        case SDPVariable.ActiveSessionsEMailCount:
        case SDPVariable.ActiveSessionsIMCount:
          return true;
        default:
          return false;
      }
    }
  }
}
