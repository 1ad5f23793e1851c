/*
 * Session state event that adds only an SNI string.
 */
using System.ServiceModel;

namespace Dortarix.QuareVex.General
{
  public interface ISessionAssignServiceEventValue : ISessionStateChangedEventValue, ICommonEventValue
  {

    string SNI { get; }

  }
}
