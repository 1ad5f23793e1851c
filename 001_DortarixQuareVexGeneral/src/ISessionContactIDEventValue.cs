/*
 * Session state event carrying a contact identifier.
 */
using System.ServiceModel;

using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{ 
  public interface ISessionContactIDEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {
    ContactIdentifier Contact { get; }

  }
}
