using Dortarix.QuareVex.General;

namespace Dortarix.QuareVex.General
{   
  /// <summary>
  /// IParkServerDTMFEventValue.
  /// </summary>
  public interface IParkServerDTMFEventValue : IParkServerEventValue, ICommonEventValue
  {

    /// <summary>
    /// get the DTMF.
    /// </summary>
    string DTMF { get; }

  }

}
