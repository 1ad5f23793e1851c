/*
 * Enqueue event: the agent, a double enqueue priority, a 16-bit list priority, and the skill
 * demand as a session skill list.
 */
using System;
using System.ServiceModel;

using Dortarix.QuareVex.General;

using Dortarix.QuareVex.General.Remoting;

using Dortarix.Tools;

namespace Dortarix.QuareVex.General

{ 
  public interface ISessionEnqueueEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    IAgent Agent { get; }

    double EnqueuePriority { get; }

    Int16 ListPriority { get; }

    ISessionSkillList SkillDemand { get; }

  }
}
