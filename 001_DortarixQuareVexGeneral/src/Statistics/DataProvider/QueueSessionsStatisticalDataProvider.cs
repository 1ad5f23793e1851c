using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
  /// <summary>Class to be used to retrieve the data of the Queued Sessions (Calls and ECS).</summary>
  [Serializable]
  public class QueueSessionsStatisticalDataProvider : StatisticalDataProvider
  {
    /// <summary>
    /// The queued-sessions table type is fixed here and passed to the base class.
    /// </summary>
    public QueueSessionsStatisticalDataProvider() : base(SDPDataTableType.QueueSessionsSDPDT)
    { }
    
		/// <summary>Gets a list with the valid variables for the current SDP.</summary>
		/// <returns>List with the valid variables.</returns>
		public override Dictionary<SDPVariable, bool> GetValidVariables()
    {
      // Each call returns a new dictionary; its eighteen keys must match the cases in
      // CheckVariable.
      return new Dictionary<SDPVariable, bool> { 
							{SDPVariable.QueuePosition, true},
              {SDPVariable.From, true},
              {SDPVariable.To, true},
              {SDPVariable.MediaType, true},
              {SDPVariable.QueuePriority, true},
              {SDPVariable.RequiredAgent, true},
              {SDPVariable.RequiredExtension, true},
              {SDPVariable.RequiredSkills, true},
              {SDPVariable.InteractionType, true},
              {SDPVariable.ServiceID, true},
							{SDPVariable.ServiceName, true},
							{SDPVariable.CallSiteID, true},             
              {SDPVariable.QueueTimeTotal, true},
              {SDPVariable.QueueTimeExpected, true},
							{SDPVariable.AgentName, true},
							{SDPVariable.SiteName, true},
							{SDPVariable.AgentSiteID, true},
							{SDPVariable.AgentSiteName, true}
      };
    }

		/// <summary>Checks if the variable ir valid for the current SDP.</summary>
		/// <param name="variable">Variable to be checked.</param>
		/// <returns>Variable is valid or not.</returns>
    protected override bool CheckVariable(SDPVariable variable)
    {
      // These are the same eighteen variables as GetValidVariables, in another order; add any new
      // queued-session variable to both lists.
      switch (variable)
      {
        case SDPVariable.QueueTimeTotal:
        case SDPVariable.QueuePosition:
        case SDPVariable.QueueTimeExpected:
        case SDPVariable.From:
        case SDPVariable.To:
        case SDPVariable.MediaType:
        case SDPVariable.QueuePriority:
				case SDPVariable.RequiredAgent:
				case SDPVariable.RequiredExtension:
        case SDPVariable.RequiredSkills:
        case SDPVariable.InteractionType:
        case SDPVariable.ServiceName:
				case SDPVariable.AgentName:
				case SDPVariable.SiteName:
				case SDPVariable.AgentSiteName:
        case SDPVariable.ServiceID:
				case SDPVariable.CallSiteID:
				case SDPVariable.AgentSiteID:
          return true;
        default:
          // Aggregate figures such as QueueTimeMax are rejected for individual queued sessions.
          return false;
      }
    }
  }
}
