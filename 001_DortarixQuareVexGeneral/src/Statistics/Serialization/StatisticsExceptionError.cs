namespace Dortarix.QuareVex.General.Statistics.Serialization
{
	/// <summary>
	/// Error codes of a statistics exception.
	/// </summary>
	public enum StatisticsExceptionError
	{
		/// <summary>
		/// The requested object does not exist.
		/// </summary>
		DoesNotExist = -1,
		/// <summary>
		/// No error.
		/// </summary>
		None = 0,
		/// <summary>
		/// The service is not ready to answer.
		/// </summary>
		NotReadyToAnswer = 1,
		/// <summary>
		/// The request is not valid.
		/// </summary>
		BadRequest = 2,
		/// <summary>
		/// The service is overloaded.
		/// </summary>
		Overload = 2,
		/// <summary>
		/// Any other error.
		/// </summary>
		Other = 99
	}
}
