using System.ServiceModel;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
  /// <summary>
  /// the Park Server Event.
  /// </summary>
  public interface IParkServerEventValue : ICommonEventValue
  {
    /// <summary>
    /// Get the InteractionLegID.
    /// </summary>
    int InteractionLegID { get; }
    /// <summary>
    /// Get the ParkSeq.
    /// </summary>
    int ParkSeq { get; }
  }

}
