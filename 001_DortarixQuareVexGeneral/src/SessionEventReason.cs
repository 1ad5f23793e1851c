/*
 * Reasons attached to session events, numbered consecutively from 3200 to 3227. They cover agent
 * and destination failures, failed delivery, park and overflow, cancellations, script thread
 * contention, overload, and mail server availability.
 */
namespace Dortarix.QuareVex.General
{
	public enum SessionEventReason
	{
		/// <summary>
		/// AgentBusy and AgentNoAnswer are separate values from Busy and NoAnswer at 3206 and 3207.
		/// </summary>
		AgentBusy					= 3200,
		AgentNoAnswer				= 3201,
        InteractionAbandoned		= 3202,
		Timeout						= 3203,
		InvalidDestination			= 3204,
        Reject						= 3205,
        Busy						= 3206,
        NoAnswer					= 3207,
        Other						= 3208,
        WrongDestination			= 3209,
        DeliverFailed				= 3210,
        ParkFailed					= 3211,
        OverflowFailed				= 3212,
        AgentReject					= 3213,
        OperationCancelled          = 3214,
        AgentEmailNotSent           = 3215,
        UnPermitedServiceState      = 3216,        
        RoutingScriptFailed			= 3217,
        AgentRejectAfter			= 3218,
        VoiceMailDetected			= 3219,
        Unconditional				= 3220,
        NotReachable				= 3221,
        BandwidthExceeded			= 3222,
        ScriptingContentionNotEnoughThreads = 3223,
        OperationsOverload			= 3224,
        OperationError				= 3225, // Generic Error
        ControlIVRChannels			= 3226,
        MailServerTemporarilyUnavailable = 3227
    }
}
