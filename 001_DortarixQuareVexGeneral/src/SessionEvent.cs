/*
 * Events in a session's life, numbered consecutively from 3000 to 3026. They cover creation,
 * routing and queueing, agent assignment, delivery, contact attempts, wrapup, ending and shelving.
 */
namespace Dortarix.QuareVex.General
{
	public enum SessionEvent
	{
		Create				= 3000,
		Distribute			= 3001,
		CancelDistribution	= 3002,
		AssignService		= 3003,
		Enqueue				= 3004,
		Dequeue				= 3005,
		AssignAgent			= 3006,
		DeassignAgent		= 3007,
		Deliver				= 3008,
		MakeContact			= 3009,
		MakeContactPredictive = 3010,
		MakeContactFailed	= 3011,
		Connecting			= 3012,
		Working             = 3013,
		Wrapup				= 3014,
		Reject				= 3015,
		Overflow			= 3016,
		Abandon				= 3017,
		End					= 3018,
		Terminate			= 3019,
		Preview				= 3020,
		PredictiveStart		= 3021,
		BusinessOutcome		= 3022,
		ContactID			= 3023,
		PredictiveParked	= 3024,
		Shelved				= 3025,
		Unshelved			= 3026
	}
}
