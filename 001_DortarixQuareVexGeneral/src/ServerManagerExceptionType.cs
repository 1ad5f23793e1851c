/*
 * Reasons a server-manager operation failed, numbered 0 to 44 with no gaps or repeats.
 * UnableToExecute is zero, so it is what an unassigned value reads as.
 */
namespace Dortarix.QuareVex.General
{
	public enum ServerManagerExceptionType
	{
		UnableToExecute                                 = 0,
		UnableToRegisterInSIPProxy                      = 1,
		LoginPasswordFailed                             = 2,
		ServiceSessionsStillOpen                        = 3,
        SystemStateSuspending                           = 4,
        SystemStateShutdown                             = 5,
        ExtensionNotSet                                 = 6,
        /// <summary>
        /// Codes 7 through 16 cover state or lookup failures for services, agents, agent sessions
        /// and supervisors. Codes 20 through 27 cover agent extension, sign-in, service assignment
        /// and wrapup requests.
        /// </summary>
        ServiceInvalidState                             = 7,
        AgentAlreadyLoggedIn                            = 8,
        AgentInLogoutProcess                            = 9,
        AgentInvalidState                               = 10,
        AgentNotFound                                   = 11,
        ServiceNotFound                                 = 12,
        NotReadyReasonNotFound                          = 13,
        AgentSessionInvalidState                        = 14,
        AgentSessionWithInteractions                    = 15,
        SupervisorInvalidState                          = 16,
        InteractionHandleTimeExpired                    = 17,
        NoSupervisorAvailable                           = 18,
        InteractionNotFound                             = 19,
        AgentExtensionNotSet                            = 20,
        AgentNotSignedIn                                = 21,
        AgentNotSignedOut                               = 22,
        AgentSignedOut                                  = 23,
        AgentNotAssignedToService                       = 24,
        AgentSessionNotAssignedToService                = 25,
        AgentSessionServiceOnDemandWrapupDisabled       = 26,
        AgentSessionWrapupAlreadyRequested              = 27,
        ListenInOperatonException                       = 28,
        CannotDialToSelf                                = 29,
        ContactInvalidState                             = 30,
        ControlAgentsLogged                             = 31,
        DialPlanNotFound                                = 32,
        UnAuthorizedCall                                = 33,  
        UnAuthorizedCallNoMatchingRules                 = 34,  
        /// <summary>
        /// Codes 35 to 37 cover a refused operation and a missing session or shelf item.
        /// </summary>
        OperationNotAllowed                             = 35,
        SessionNotFound                                 = 36,
        ShelfItemNotFound                               = 37,
        NoSessionsAvailable                             = 38,
        BusinessOutcomeNotAssignedToService             = 39,
        AgentOffSchedule                                = 40,
        SystemOverload                                  = 41,
        InvalidPolicyException                          = 42,
        /// <summary>
        /// Codes 43 and 44 add to the wrapup codes 26 and 27. New codes go on from 45 so that
        /// values stay unique.
        /// </summary>
        AgentSessionServiceExtendedWrapupDisabled       = 43,
        AgentSessionServiceMaxWrapupTimeAllowedExceeded = 44
	}
}
