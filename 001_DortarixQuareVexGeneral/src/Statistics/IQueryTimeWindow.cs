using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Specifies the Conditions for a Statistics Query based on Minutes, Hours or Dates.</para>
	/// </summary>
	public interface IQueryTimeWindow
	{
		/// <summary>
		/// <para>Gets or Sets type of time window used for statistic query.</para>
		/// <para>Can be NONE, MINUTES, HOURS OR RANGE Dates.</para>
		/// </summary>
		TimeWindow Type {get; set;}

		/// <summary>
		/// <para>Gets or Sets Value for time window used for statistic query.
		/// Can be Minutes, Hours, or Dates</para>
		/// </summary>
		Object Value {get; set;}

		/// <summary>
		/// <para>Gets or Sets Second Value of time window used for statistic query.
		/// Can only be dates.
		/// </para>
		/// <para>Value is set to ignored if time window is set to be Minutes or hours.</para>
		/// </summary>
		Object Value1 {get; set;}
	}
}
