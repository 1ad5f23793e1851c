/*
 * Route-end event value: the shared state-change fields plus FinalSegment and the
 * RecordFileNameList string.
 */
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface ICallControlRouteEndEventValue : ICallControlStateChangedEventValue, ICommonEventValue
	{
        bool FinalSegment { get; }
        string RecordFileNameList { get; }
	}
}
