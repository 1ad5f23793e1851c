/*
 * Distribution event with sender and recipient fields, type, media and preferred agent. It also
 * has a double priority, a nullable reschedule date, a 16-bit list priority and an outcome reason
 * ID. Readers must handle RescheduleDate being null.
 */
using System;
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{
  public interface ISessionDistributeEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    string From { get; }

    string FromAddress { get; }

    string FromDisplayName { get; }

    string To { get; }

    string ToAddress { get; }

    string ToDisplayName { get; }

    SessionType Type { get; }

    InteractionMediaType InteractionMediaType { get; }

    IAgent PreferredAgent { get; }

    double Priority { get; }

    Nullable<DateTime> RescheduleDate { get; }

    Int16 ListPriority { get; }

    int OutcomeReasonID { get; }
  }

}
