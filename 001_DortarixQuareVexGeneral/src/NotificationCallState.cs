/*
 * Call states reported in notifications, numbered consecutively from 4000 to 4015, including the
 * predictive states.
 */
namespace Dortarix.QuareVex.General
{
	public enum NotificationCallState
	{
		Routing = 4000,
		RouteEnd = 4001,
		Offering = 4002,
		Inviting = 4003,
		Connected = 4004,
		Held = 4005,
		Extended = 4006,
		Disconnected = 4007,
		Discarded = 4008,
		PredictiveStart = 4009,
		PredictiveWaiting = 4010,
		PredictiveEnd = 4011,
		PredictiveDisconnected = 4012,
		Recycled = 4013,
		PredictiveDiscarded = 4014,
		PredictiveParked = 4015
	}
}
