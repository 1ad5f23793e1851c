/*
 * Enums describing an agent session: a flag set of operations the session allows, the events it
 * raises, the reasons attached to those events, and the states it moves through. All but the flag
 * set take their numbers from GeneralEvent members. Code can therefore cast a GeneralEvent value
 * to the matching enum here without a lookup table. The flag set instead uses its own bit values,
 * so several operations can be held in one value.
 */
using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Each member other than None is a distinct single bit, from 0x1 up to 0x20000. Permissions
    /// therefore combine with | and are tested with &amp;. For example, Dial | Discard gives 0x5,
    /// and 0x5 &amp; Reschedule is zero, so Reschedule is not allowed.
    /// </summary>
    [Flags]
	public enum AgentSessionCanDoOperationType 
	{
		None						= 0,
		Dial						= 0x00000001,
		Reschedule					= 0x00000002,
		Discard						= 0x00000004,
		Addresses					= 0x00000008,
		Terminate					= 0x00000010,
		EndWrapUp					= 0x00000020,
        NewEmail                    = 0x00000040,
        Consult                     = 0x00000080,
        Transfer                    = 0x00000100,
        RequestWrapUp               = 0x00000200,
        StartScreenRecording        = 0x00000400,
        StopScreenRecording         = 0x00000800,
        AssignService               = 0x00001000,
        PublicShelve                = 0x00002000,
        PrivateShelve               = 0x00004000,
        BusinessOutcome             = 0x00008000,
        ShowAutomaticRecording      = 0x00010000,
        ExtendWrapUp                = 0x00020000

    }

    /// <summary>
    /// Session events, each numbered from its GeneralEvent counterpart. AssignService maps to
    /// GeneralEvent.AgentServiceAssign rather than to a session-prefixed member.
    /// </summary>
    public enum AgentSessionEvent
	{
		Create	        =(int)GeneralEvent.AgentSessionCreates,
		AddInteraction	=(int)GeneralEvent.AgentSessionAddsInteraction,
		RemoveInteraction=(int)GeneralEvent.AgentSessionRemovesInteraction,
		InteractionConnected=(int)GeneralEvent.AgentSessionsInteractionIsConnected,
		Terminate      =(int)GeneralEvent.AgentSessionTerminates,
		WrapupTimeout   = (int)GeneralEvent.AgentSessionTimerWrapupExpires,
		PreviewTimeout  = (int)GeneralEvent.AgentSessionTimerPreviewExpires,
        StartInteraction = (int)GeneralEvent.AgentSessionStartsInteraction,
        CancelWaiting = (int) GeneralEvent.AgentSessionCancelsWaiting,
        EndWrapup = (int) GeneralEvent.AgentSessionEndsWrapup,
        AssignService = (int) GeneralEvent.AgentServiceAssign,
        ExecuteScript = (int) GeneralEvent.AgentSessionRunScript,
        RequestedWrapup = (int) GeneralEvent.AgentSessionRequestedWrapup,
        StartScreenRecording = (int) GeneralEvent.AgentSessionStartScreenRecording,
        StopScreenRecording = (int) GeneralEvent.AgentSessionStopScreenRecording,
        BusinessOutcome = (int) GeneralEvent.AgentSessionBusinessOutcome,
        FailScreenRecording = (int) GeneralEvent.AgentSessionFailScreenRecording,
        ExtendedWrapup = (int) GeneralEvent.AgentSessionExtendedWrapup
    }

    /// <summary>
    /// Reasons attached to session events. Other takes its number from
    /// GeneralEvent.AgentSessionXerror.
    /// </summary>
    public enum AgentSessionEventReason
    {
        Offering = (int)GeneralEvent.AgentSessionOffering,
        Inviting = (int)GeneralEvent.AgentSessionInviting,
        LocalError = (int)GeneralEvent.AgentSessionLocalError,
        InvalidDestination = (int)GeneralEvent.AgentSessionInvalidDestination,
        NoAnswer = (int)GeneralEvent.AgentSessionNoAnswer,
        Busy = (int)GeneralEvent.AgentSessionBusy,
        Other = (int)GeneralEvent.AgentSessionXerror,
        WrongDestination = (int)GeneralEvent.AgentSessionWrongDestination,
        OK = (int)GeneralEvent.AgentSessionOK,
        Reject = (int)GeneralEvent.AgentSessionReject,
        NewEmail = (int)GeneralEvent.AgentSessionNewEmail,
        Reply = (int)GeneralEvent.AgentSessionReply,
        ReplyAll = (int)GeneralEvent.AgentSessionReplyAll,
        Forward = (int)GeneralEvent.AgentSessionForward,
        Consult = (int)GeneralEvent.AgentSessionConsult,
        Transfer = (int)GeneralEvent.AgentSessionTransfer,
        Recycled = (int)GeneralEvent.AgentSessionRecycled
    }
    
    /// <summary>
    /// States a session can be in, numbered from GeneralEvent so that a state can be compared with
    /// or cast from the event number directly.
    /// </summary>
    public enum AgentSessionState
	{
        Idle		= (int)GeneralEvent.AgentSessionIsIdle,
        Preview		= (int)GeneralEvent.AgentSessionIsPreview,
        Connecting	= (int)GeneralEvent.AgentSessionIsConnecting,
        Working		= (int)GeneralEvent.AgentSessionIsWorking,
        Wrapup		= (int)GeneralEvent.AgentSessionIsWrapup,
        Terminate   = (int)GeneralEvent.AgentSessionIsTerminated,
        Waiting     = (int)GeneralEvent.AgentSessionWaiting
    }
}
