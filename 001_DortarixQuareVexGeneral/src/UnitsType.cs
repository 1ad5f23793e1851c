/*
 * Units of a value, numbered 7500 to 7503, with Unknown first.
 */
namespace Dortarix.QuareVex.General
{
    public enum UnitsType
    {
		Unknown = 7500,
		Numeric = 7501,
		Time = 7502,
		Percentage = 7503
    }
}
