using System.ServiceModel;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
  /// <summary>
  /// ParkServerInstantMessageEvent.
  /// </summary>
  public interface IParkServerInstantMessageEventValue :  IParkServerEventValue, ICommonEventValue
  {

    /// <summary>
    /// get the Message.
    /// </summary>
    string Message { get; }

  }

}
