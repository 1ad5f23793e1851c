using System.ServiceModel;

using Dortarix.QuareVex.General;

using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
  /// <summary>
  /// IServiceEventValue.
  /// </summary>
  public interface IServiceEventValue : ICommonEventValue
  {
    /// <summary>
    /// Get the Service.
    /// </summary>
    IService Service { get;}

  }

}
