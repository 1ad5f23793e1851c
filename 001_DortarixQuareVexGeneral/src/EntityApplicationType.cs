/*
 * Kinds of entity application, numbered implicitly from zero.
 */
namespace Dortarix.QuareVex.General
{
    public enum EntityApplicationType { All, NTService, ApplicationPool, ClusterGroup, HardwareMonitoring }
}
