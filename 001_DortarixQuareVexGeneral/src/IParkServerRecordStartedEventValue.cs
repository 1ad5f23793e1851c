using System.ServiceModel;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
  /// <summary>
  /// ParkServerRecordStartedEventValue.
  /// </summary>
  public interface IParkServerRecordStartedEventValue : IParkServerEventValue, ICommonEventValue
  {

    /// <summary>
    /// get the File Name.
    /// </summary>
    string FileName{ get; }

  }

}
