using System;

namespace Dortarix.QuareVex.General.Statistics
{
	/// <summary>
	/// <para>Specifies Statistics Exception.</para>
	/// </summary>
	public interface IStatisticsException
	{
		/// <summary>
		/// <para>Gets and Sets the ExceptionCode.</para>
		/// </summary>
		Serialization.StatisticsExceptionError ExceptionCode { get; set; }
	}
}
