namespace Dortarix.QuareVex.General.Trace
{
	/// <summary>
	/// FileHeaderDelegate delegate.
	/// </summary>
	public delegate void FileHeaderDelegate(TraceClient traceClient);
}
