/*
 * How a subscriber is registered. NotSpecified comes last, at 3.
 */
namespace Dortarix.QuareVex.General.Remoting
{
	public enum SubscriberType
	{
		Redundant,
		NonRedundantWellknown,
		NonRedundantObjectRef,
		NotSpecified
	}
}
