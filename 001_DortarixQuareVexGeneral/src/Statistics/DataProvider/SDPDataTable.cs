/*
 * Builds and carries the tabular result of a statistical data provider: a System.Data.DataTable
 * whose columns come from the provider's enabled variables and whose rows are keyed by an ID
 * column. The constructor takes the column names, the column types (through
 * GetSDPVariableDataType) and the initial rows from the provider. The InitializeRows methods later
 * clear the rows and reseed them from IDs, names or ID pairs, or record only a rows-definition
 * flag. Columns records the enabled variables in table order, with an AgentID entry first for the
 * ServiceAgentSDPDT combined type. Custom ISerializable support writes every property under short
 * keys and rebuilds the table through GhostDataTableSerializer, so both directions must use the
 * same keys.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Runtime.Serialization;
using Dortarix.QuareVex.General.Serialization;
using Dortarix.QuareVex.General.Statistics.Serialization;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>Implementation of ISDPDataTable.</summary>
  [Serializable]
  public class SDPDataTable : ISDPDataTable, ISerializable
  {
    #region Constructors

    /// <summary>Initializes a new instance of the <see cref="SDPDataTable"/> class.</summary>
    /// <param name="dataProvider">The data provider which data will be retrieved.</param>
    public SDPDataTable(StatisticalDataProvider dataProvider)
    {
      // A null or empty provider name falls back to "ID". Every InitializeRows method below looks
      // up the key column by this name.
      IDsColumnName = string.IsNullOrEmpty(dataProvider.IDsColumnName) ? "ID" : dataProvider.IDsColumnName;
      DataTableType = dataProvider.Type;
      DataTable = new DataTable(dataProvider.DataTableName);

      // With no explicit row definition, rows are seeded from the provider's ID list before any
      // variable column exists, so the ID column becomes the first column of the table.
      if (dataProvider.RowsIDsDefinition == SDPRowsIDsDefinition.None)
      {
        InitializeRowsIDs(dataProvider.DataProviderIds);
        // This records None explicitly because the list overload of InitializeRowsIDs does not
        // touch RowsIDsDefinition.
        RowsIDsDefinition = SDPRowsIDsDefinition.None;
      }
      else {
        // In this branch no rows and no ID column are created here; only the definition is copied,
        // and one of the InitializeRows methods is expected to set up the rows later.
        RowsIDsDefinition = dataProvider.RowsIDsDefinition;
      }

			// Columns is replaced below for combined providers, so this empty list is the starting
			// point only for non-combined ones.
			Columns = new List<SDPVariable>();
			if (dataProvider.IsCombinedSDP)
			{
				// For ServiceAgentSDPDT this puts AgentID first in Columns. No DataTable column is
				// added for it here, so Columns can hold entries that have no DataTable column of
				// the same name.
				Columns = GetCombinedSDPColumns(dataProvider.Type);
        // The cast assumes that every provider reporting IsCombinedSDP is a
        // CombinedStatisticalDataProvider; any other type throws InvalidCastException here.
        RowsIDsDefinitionSecondEntity = ((CombinedStatisticalDataProvider)dataProvider).RowsIDsDefinitionSecondEntity;
			}

      // Only variables flagged true become columns, named by the enum member's name. For example,
      // IDs {3, 7} with {TalkTimeTotal: true, Name: false} give columns ID and TalkTimeTotal (both
      // Int32) and two rows whose TalkTimeTotal is DBNull, because the column was added after the
      // rows.
      foreach (KeyValuePair<SDPVariable, bool> variable in dataProvider.DataProviderVariables)
      {
        if (variable.Value)
        {
          Columns.Add(variable.Key);
          // DataTable.Columns.Add throws DuplicateNameException if a variable name matches an
          // existing column, for example IDsColumnName.
          DataTable.Columns.Add(variable.Key.ToString(), GetSDPVariableDataType(variable.Key));
        }
      }
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="SDPDataTable"/> class for remoting.
    /// </summary>
    /// <param name="info">Serialized data.</param>
    /// <param name="context">Context.</param>
    [System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand,
			Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
    protected SDPDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
    {
      // Each key read here must match the key written in GetObjectData: "C", "DTT", "ICN", "RID",
      // "RIDSE", "SE" and "DT". Renaming a key on one side only breaks deserialization.
      Columns = (List<SDPVariable>)info.GetValue("C", typeof(List<SDPVariable>));
      DataTableType = (SDPDataTableType)info.GetValue("DTT", typeof(SDPDataTableType));
      IDsColumnName = info.GetString("ICN");
      RowsIDsDefinition = (SDPRowsIDsDefinition)info.GetValue("RID", typeof(SDPRowsIDsDefinition));
      RowsIDsDefinitionSecondEntity = (SDPRowsIDsDefinition)info.GetValue("RIDSE", typeof(SDPRowsIDsDefinition));
      StatisticsException = (StatisticsException)info.GetValue("SE", typeof(StatisticsException));
      // The DataTable is not stored directly; it is rebuilt by calling Save on the
      // GhostDataTableSerializer that GetObjectData filled with Load.
      GhostDataTableSerializer gdts = (GhostDataTableSerializer)info.GetValue("DT", typeof(GhostDataTableSerializer));
      DataTable = gdts.Save();  
    }

    #endregion Constructors

    #region Public Properties

    /// <summary>Gets the columns.</summary>
    /// <value>The columns.</value>
    public List<SDPVariable> Columns
    {
      get;
      private set;
    }

    /// <summary>Gets the data table.</summary>
    /// <value>The data table.</value>
    public DataTable DataTable 
    { 
      get; 
      private set;
    }

    /// <summary>Gets the data table rows.</summary>
    /// <value>The data table rows.</value>
    public DataRowCollection DataTableRows 
    { 
      get {
        // This returns the table's own row collection, so rows added or removed through it change
        // DataTable itself.
        return DataTable.Rows;
      }
    }

    /// <summary>Gets or sets the type of the data table.</summary>
    /// <value>The type of the data table.</value>
    public SDPDataTableType DataTableType 
    { 
      get; 
      set; 
    }

    /// <summary>Column's name for Ids.</summary>
    public string IDsColumnName 
    { 
      get; 
      set; 
    }

    /// <summary>Identifies whether the rows's IDs have been defined explicitly or not.</summary>
    public SDPRowsIDsDefinition RowsIDsDefinition 
    { 
      get; 
      set; 
    }

		/// <summary>Identifies whether the rows's IDs of the second entity have been defined explicitly or not.</summary>
		public SDPRowsIDsDefinition RowsIDsDefinitionSecondEntity
		{
			get;
			set;
		}

    /// <summary>Gets or sets the exception.</summary>
    /// <value>The exception.</value>
    public StatisticsException StatisticsException 
    { 
      get; 
      set; 
    }

    #endregion Public Properties

    #region Methods

    /// <summary>Based on the variable gets type for such variable.</summary>
    /// <param name="variable">The variable for which the type will be retrieved.</param>
    /// <returns>Variable's type.</returns>
    public static Type GetSDPVariableDataType(SDPVariable variable)
    {
      // Most variables map to Int32, and so does every variable not listed, such as ListID,
      // AgentID or the contact counts. The exceptions are: three historical queue times as Int64,
      // several state, outcome and skill variables as their own types, two ready-on-started
      // variables as IList, names and addresses as String, and five rate or priority variables as
      // Double.
      switch (variable)
      {
        case SDPVariable.AgentsLoggedCount:
        case SDPVariable.AgentsReadyCount:
        case SDPVariable.AgentsNotReadyCount:
        case SDPVariable.AgentsSignedInCount:
        case SDPVariable.AgentsAvailableCount:
        case SDPVariable.AgentsIdleCount:
        case SDPVariable.AgentsBusyCount:
        case SDPVariable.AgentsWrapupCount:
        case SDPVariable.AgentsPreviewingCount:
        case SDPVariable.AgentsReservedCount:
        case SDPVariable.AgentStateTime:
        case SDPVariable.AgentLoggedStateTime:
        case SDPVariable.AgentSignedStateTime:
        case SDPVariable.AgentReadinessStateTime:
        case SDPVariable.AgentNotReadyReason:
        case SDPVariable.AgentNotReadyReasonTime:
        case SDPVariable.LoginTimeTotal:
        case SDPVariable.LoginTimeMax:
        case SDPVariable.LoginTimeAvg:
        case SDPVariable.LoginTimeCount:
        case SDPVariable.NotReadyTimeTotal:
        case SDPVariable.NotReadyTimeMax:
        case SDPVariable.NotReadyTimeAvg:
        case SDPVariable.NotReadyTimeCount:
        case SDPVariable.ReadyTimeTotal:
        case SDPVariable.ReadyTimeMax:
        case SDPVariable.ReadyTimeAvg:
        case SDPVariable.ReadyTimeCount:
        case SDPVariable.AvailableTimeTotal:
        case SDPVariable.AvailableTimeMax:
        case SDPVariable.AvailableTimeAvg:
        case SDPVariable.AvailableTimeCount:
        case SDPVariable.WaitingTimeTotal:
        case SDPVariable.WaitingTimeMax:
        case SDPVariable.WaitingTimeAvg:
        case SDPVariable.WaitingTimeCount:
        case SDPVariable.SignInTimeTotal:
        case SDPVariable.SignInTimeMax:
        case SDPVariable.SignInTimeAvg:
        case SDPVariable.SignInTimeCount:
        case SDPVariable.AlertingTimeTotal:
        case SDPVariable.AlertingTimeMax:
        case SDPVariable.AlertingTimeAvg:
        case SDPVariable.AlertingTimeCount:
        case SDPVariable.TalkTimeTotal:
        case SDPVariable.TalkTimeMax:
        case SDPVariable.TalkTimeAvg:
        case SDPVariable.TalkTimeCount:
        case SDPVariable.WrapupTimeTotal:
        case SDPVariable.WrapupTimeMax:
        case SDPVariable.WrapupTimeAvg:
        case SDPVariable.WrapupTimeCount:
        case SDPVariable.HoldTimeTotal:
        case SDPVariable.HoldTimeMax:
        case SDPVariable.HoldTimeAvg:
        case SDPVariable.HoldTimeCount:
        case SDPVariable.SupervisorHelpTimeTotal:
        case SDPVariable.SupervisorHelpTimeMax:
        case SDPVariable.SupervisorHelpTimeAvg:
        case SDPVariable.SupervisorHelpTimeCount:
        case SDPVariable.HandledAlertingTimeTotal:
        case SDPVariable.HandledAlertingTimeMax:
        case SDPVariable.HandledAlertingTimeAvg:
        case SDPVariable.HandledAlertingTimeCount:
        case SDPVariable.AbandonedAlertingTimeTotal:
        case SDPVariable.AbandonedAlertingTimeMax:
        case SDPVariable.AbandonedAlertingTimeAvg:
        case SDPVariable.AbandonedAlertingTimeCount:
        case SDPVariable.ManualTalkTimeTotal:
        case SDPVariable.ManualTalkTimeMax:
        case SDPVariable.ManualTalkTimeAvg:
        case SDPVariable.ManualTalkTimeCount:
        case SDPVariable.QueueTimeTotal:
        case SDPVariable.QueueTimeMax:
        case SDPVariable.QueueLength:
				case SDPVariable.QueuePosition:
        case SDPVariable.QueueTimeAvg:
        case SDPVariable.QueueTimeExpected:
        case SDPVariable.ServiceLevelCallFormula1:
        case SDPVariable.ServiceLevelCallFormula2:
        case SDPVariable.ServiceLevelCallFormula3:
        case SDPVariable.ServiceLevelMailFormula1:
        case SDPVariable.ServiceLevelMailFormula2:
        case SDPVariable.ServiceLevelMailFormula3:
        case SDPVariable.ServiceLevelIMFormula1:
        case SDPVariable.ServiceLevelIMFormula2:
        case SDPVariable.ServiceLevelIMFormula3:
        case SDPVariable.InteractionsHandledTotal:
        case SDPVariable.InteractionsAbandonedTotal:
        case SDPVariable.InteractionsRejectedTotal:
        case SDPVariable.InteractionsCancelledTotal:
        case SDPVariable.InteractionsOverflowedTotal:
        case SDPVariable.InteractionsDialedTotal:
        case SDPVariable.NuisanceRatio:
        case SDPVariable.OutboundCallsPredictive:
        case SDPVariable.OutboundCallsPower:
        case SDPVariable.OutboundCallsRetention:
        case SDPVariable.OutboundCallsRouting:
        case SDPVariable.AgentAllocationRatio:
        case SDPVariable.RequiredAgent:
        case SDPVariable.InteractionType:
        case SDPVariable.ServiceID:
				case SDPVariable.CallSiteID:
        case SDPVariable.AgentSiteID:
        case SDPVariable.DeliveredQueueTimeTotal:
        case SDPVariable.DeliveredQueueTimeMax:
        case SDPVariable.DeliveredQueueTimeAvg:
        case SDPVariable.DeliveredQueueTimeCount:
        case SDPVariable.PreviewTimeTotal:
        case SDPVariable.PreviewTimeMax:
        case SDPVariable.PreviewTimeAvg:
        case SDPVariable.PreviewTimeCount:
          
        case SDPVariable.StartedServicesCount:
        case SDPVariable.ActiveSessionsCount:
        case SDPVariable.ActiveSessionsAudioVideoCount:
        case SDPVariable.CallsEnqueued:        
          
        case SDPVariable.TriesBusy:         
        case SDPVariable.TriesConnected:
        case SDPVariable.TriesInvalidNumber:
        case SDPVariable.TriesNoAnswer:
        case SDPVariable.TriesVoiceMail:
        case SDPVariable.TriesFax:
        case SDPVariable.TriesReject:
        case SDPVariable.TriesNotReachable:
				case SDPVariable.AgentWorkstationID:
        case SDPVariable.HistoricalQueueTimeCount:
				case SDPVariable.ParkTimeTotal:
				case SDPVariable.ParkTimeMax:
				case SDPVariable.ParkTimeAvg:
				case SDPVariable.ParkTimeCount:
        case SDPVariable.ActiveSessionsEMailCount:
        case SDPVariable.ActiveSessionsIMCount:
        case SDPVariable.EnqueuedTimeMax:
          // Because default also returns Int32, the explicit cases above give the same result as
          // leaving them out; a variable needs its own case only to get a type other than Int32.
          return Type.GetType("System.Int32");

        case SDPVariable.HistoricalQueueTimeTotal:
        case SDPVariable.HistoricalQueueTimeMax:
        case SDPVariable.HistoricalQueueTimeAvg:
          // Only these three queue-time variables are 64-bit; HistoricalQueueTimeCount is listed
          // with the Int32 group above.
          return Type.GetType("System.Int64");

        case SDPVariable.AgentLoggedState:
          return typeof(AgentLogged);
        case SDPVariable.AgentReadinessState:
          return typeof(AgentReadiness);
        case SDPVariable.AgentSignedState:
          // AgentSignedState maps to AgentNotReadyReasonType, not to a type named after the
          // variable.
          return typeof(AgentNotReadyReasonType);
        case SDPVariable.AgentState:
          return typeof(AgentState);
        case SDPVariable.BusinessOutcomesCount:
          return typeof(BusinessOutcomesCount);
        case SDPVariable.MediaOutcomesCount:
          return typeof(MediaOutcomesCount);
        case SDPVariable.ServiceState:
          return typeof(ServiceState);
				case SDPVariable.RequiredSkills:
					return typeof(ISessionSkillList);
        case SDPVariable.MediaType:
          return typeof(InteractionMediaType);
        case SDPVariable.SessionOutcomesCount:
          return typeof(SessionOutcomesCount);
        case SDPVariable.SkillsAvailable:
          return typeof(StatisticsSkillsAvailableList);
          
        case SDPVariable.ReadyOnStartedPredictiveServices:
        case SDPVariable.ReadyOnStartedOutboundServices:
          // These columns hold a whole list per cell, typed only as the non-generic IList.
          return Type.GetType("System.Collections.IList");

        case SDPVariable.From:
        case SDPVariable.To:
        case SDPVariable.RequiredExtension:
        case SDPVariable.AgentExtension:
        case SDPVariable.AgentInteraction:
        case SDPVariable.Name:
        case SDPVariable.ServiceName:
        case SDPVariable.AgentName:
        case SDPVariable.SiteName:
        case SDPVariable.AgentSiteName:
        case SDPVariable.AgentWorkstationName:
        case SDPVariable.AgentWorkstationDomainName:
          return Type.GetType("System.String");
        
        case SDPVariable.QueuePriority:
        case SDPVariable.SuccessRate:
					case SDPVariable.EnqueueRate:
					case SDPVariable.CallSetupAvg:
					case SDPVariable.CallIVRAvg:
            // Values in these columns are stored as Double, so fractional rates keep their
            // decimals, while the Int32 averages above hold whole numbers only.
            return Type.GetType("System.Double");

        default:
          return Type.GetType("System.Int32");
      }
    }

    /// <summary>Initializes the rows IDs from a list.</summary>
    /// <param name="dataProviderIDs">The data provider IDs.</param>
    public void InitializeRowsIDs(List<int> dataProviderIDs)
    {
      // Only the rows are cleared; variable columns stay. An ID column that already exists keeps
      // its type, so after InitializeRowsNames it remains String.
      DataTable.Rows.Clear();

      if (!DataTable.Columns.Contains(IDsColumnName))
      {
        DataTable.Columns.Add(IDsColumnName, Type.GetType("System.Int32"));
      }

      // Duplicate IDs produce duplicate rows, since no key constraint is set on the table; a null
      // list throws in the foreach.
      foreach (int id in dataProviderIDs)
      {
        DataRow dataRow = DataTable.NewRow();
        dataRow[IDsColumnName] = id;
        DataTable.Rows.Add(dataRow);
      }
    }


    /// <summary>Initializes the rows using names instead of IDs.</summary>
    /// <param name="dataProviderNames">List with names to set as the rows.</param>
    public void InitializeRowsNames(List<string> dataProviderNames)
    {
      // The ID column is dropped and added again as String, which also moves it to the last column
      // position. RowsIDsDefinition is left unchanged.
      DataTable.Rows.Clear();
      if (DataTable.Columns.Contains(IDsColumnName))
      {
        DataTable.Columns.Remove(IDsColumnName);
      }
      DataTable.Columns.Add(IDsColumnName, Type.GetType("System.String"));

      foreach (string name in dataProviderNames)
      {
        DataRow dataRow = DataTable.NewRow();
        dataRow[IDsColumnName] = name;
        DataTable.Rows.Add(dataRow);
      }
    }

    /// <summary>
    /// Initializes the rows IDs with associated IDs as defined in the data dictionary.
    /// </summary>
    /// <param name="rowsIdsCombinedIDs">The rows ids with the combined ids.</param>
    /// <param name="columnCombinedIDs">The column combined ids.</param>
    public void InitializeRowsIDs(Dictionary<int, List<int>> rowsIdsCombinedIDs, string columnCombinedIDs)
    {
      // Each pair produces one row, for example {5: [1, 2], 9: [4]} gives rows (5, 1), (5, 2) and
      // (9, 4). A key with an empty list adds no row.
      DataTable.Rows.Clear();
      if (!DataTable.Columns.Contains(IDsColumnName))
      {
        DataTable.Columns.Add(IDsColumnName, Type.GetType("System.Int32"));
      }
      // The combined-ID column is created as Int32 only when missing; an existing column with that
      // name keeps its type.
      if (!DataTable.Columns.Contains(columnCombinedIDs))
      {
        DataTable.Columns.Add(columnCombinedIDs, Type.GetType("System.Int32"));
      }

      List<int> combinedIDs;
      foreach (int rowId in rowsIdsCombinedIDs.Keys)
      {
        combinedIDs = (List<int>)rowsIdsCombinedIDs[rowId];
        for (int i = 0; i < combinedIDs.Count; i++)
        {
          DataRow dataRow = DataTable.NewRow();
          dataRow[IDsColumnName] = rowId;
          dataRow[columnCombinedIDs] = combinedIDs[i];
          DataTable.Rows.Add(dataRow);
        }
      }
    }

    /// <summary>
    /// Initializes the rows IDs with a specified SDPRowsIDsDefinition for those cases
    /// in which the specific IDs are not required.
    /// </summary>
    /// <param name="rowsDefinition">The rows definition.</param>
    public void InitializeRowsIDs(SDPRowsIDsDefinition rowsDefinition)
    {
      // The table ends up with no rows at all; only the ID column is ensured, and the definition
      // records how IDs are to be treated. RowsIDsDefinitionSecondEntity is left as it was.
      DataTable.Rows.Clear();

      if (!DataTable.Columns.Contains(IDsColumnName))
      {
        DataTable.Columns.Add(IDsColumnName, Type.GetType("System.Int32"));
      }

      RowsIDsDefinition = rowsDefinition;
    }


		/// <summary>
		/// Initializes the rows IDs with a specified SDPRowsIDsDefinition for those cases
		/// in which the specific IDs are not required.
		/// </summary>
		/// <param name="rowsDefinition">The rows definition.</param>
		/// <param name="rowsDefinitionSecondEntity">The rows definition of the second entity.</param>
		public void InitializeRowsIDs(SDPRowsIDsDefinition rowsDefinition, SDPRowsIDsDefinition rowsDefinitionSecondEntity)
		{
			// This does the same as the single-definition overload, but it also overwrites the
			// second-entity definition used by combined tables.
			DataTable.Rows.Clear();

			if (!DataTable.Columns.Contains(IDsColumnName))
			{
				DataTable.Columns.Add(IDsColumnName, Type.GetType("System.Int32"));
			}

			RowsIDsDefinition = rowsDefinition;
			RowsIDsDefinitionSecondEntity = rowsDefinitionSecondEntity;
		}

    /// <summary>Gets the combined SDP columns.</summary>
    /// <param name="type">The type.</param>
    /// <returns>Columns for the particular combined SDP Type.</returns>
    private static List<SDPVariable> GetCombinedSDPColumns(SDPDataTableType type)
    {
      // Only ServiceAgentSDPDT has extra leading columns. A new list is returned on every call
      // because the constructor appends the enabled variables to it.
      if (type == SDPDataTableType.ServiceAgentSDPDT) 
			{
				return new List<SDPVariable> {
					SDPVariable.AgentID
				};
      }
      return new List<SDPVariable>();
    }

		/// <summary>
		/// Required by .Net Remoting.
		/// </summary>
		/// <param name="info">Data to serialize.</param>
		/// <param name="context">Context.</param>
		[System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand,
			Flags = System.Security.Permissions.SecurityPermissionFlag.SerializationFormatter)]
		public void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			// The keys and value types written here are the contract that the protected
			// serialization constructor reads back, so they must be changed together.
			info.AddValue("C", Columns);
      info.AddValue("DTT", DataTableType);
      info.AddValue("ICN", IDsColumnName);
      info.AddValue("RID", RowsIDsDefinition);
      info.AddValue("RIDSE", RowsIDsDefinitionSecondEntity);
      info.AddValue("SE", StatisticsException);
      // The DataTable goes through GhostDataTableSerializer, filled by Load here and turned back
      // into a table by Save when deserialized.
      GhostDataTableSerializer gdts = new GhostDataTableSerializer();
      gdts.Load(DataTable);
      info.AddValue("DT", gdts);
		}

    #endregion Methods
  }
}
