using System.ServiceModel;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
  /// <summary>
  /// ParkServerSpeechEventValue.
  /// </summary>
  public interface IParkServerSpeechEventValue : IParkServerEventValue, ICommonEventValue
  {

    /// <summary>
    /// get the Phrase.
    /// </summary>
    string PHRASE{ get; }

  }

}
