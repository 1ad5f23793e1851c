/*
 * Conditions for cascade ordering, numbered explicitly from zero.
 */
namespace Dortarix.QuareVex.General
{
    public enum CascadeOrderCondition
    {
        Default             = 0,
        TimeGreaterThan     = 1,
        ServiceLevelLowerThan = 2,
        QueueSizeGreaterThan = 3
    }


}
