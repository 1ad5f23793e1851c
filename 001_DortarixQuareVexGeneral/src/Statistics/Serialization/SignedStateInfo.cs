/*
 * Records a signed agent state with the time it was set.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
    [Obsolete("This interface is deprecated. Use DataProvider objects to create queries to StatisticsService.", true)]
    public class SignedStateInfo {
    
    /// <summary>
    /// Defaults to ServiceSignOut with DateTime.MinValue, which marks the date as unset.
    /// </summary>
    public SignedStateInfo() {
      SignedState = AgentNotReadyReasonType.ServiceSignOut;
      SignedDate = DateTime.MinValue;
    }

    public SignedStateInfo(AgentNotReadyReasonType s, DateTime sd) {
      SignedState = s;
      SignedDate = sd;
    }

    public DateTime SignedDate { get; set; }

    public AgentNotReadyReasonType SignedState { get; set; }
    
  }
}
