/*
 * Admin counters for logged agents, started services and active sessions, or an error. The private
 * setters fix all values at construction.
 */
using System;

namespace Dortarix.QuareVex.General.Statistics.Serialization {
    [Serializable()]
  public class StatisticsOneAdmin : IStatisticsOneAdmin {

   public StatisticsOneAdmin(int loggedAgents, int startedServices, int activeSessions) {
     LoggedAgents = loggedAgents;
     StartedServices = startedServices;
     ActiveSessions = activeSessions;
      }

      /// <summary>
      /// All counts stay 0 in the error case.
      /// </summary>
      public StatisticsOneAdmin(StatisticsExceptionError error, string message) {
      NotReadyToAnswerException = new StatisticsException(error, message);
    }

    public int ActiveSessions { get; private set; }

    public int LoggedAgents { get; private set; }

    public StatisticsException NotReadyToAnswerException { get; private set; }
    
    public int StartedServices { get; private set; }

  }
}
