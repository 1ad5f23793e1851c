/*
 * Session creation event. It carries the interaction ID, contact, type, SNI and distribute flag.
 * It also holds sender and recipient in raw, address and display-name forms, plus media type and
 * preferred agent.
 */
using System;
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionCreateEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {
    int InteractionID { get; }

    ContactIdentifier Contact { get; }

    SessionType Type { get; }

    string SNI { get; }

    bool Distribute { get; }

    string From { get; }

    string FromAddress { get; }

    string FromDisplayName { get; }

    string To { get; }

    string ToAddress { get; }

    string ToDisplayName { get; }

    InteractionMediaType InteractionMediaType { get; }

    IAgent PreferredAgent { get; }
  }

}
