/*
 * Bit flags for the operations allowed on a call. Each member other than None is a single bit, so
 * members combine with |. For example, Park | Hold gives 0x44, and checking Hold with & returns
 * non-zero. No member uses bit 0x0001; Deliver starts at 0x0002.
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Flags]
    public enum CanDoOperationType
    {
		None				= 0,
		Deliver				= 0x0002,
		Park				= 0x0004,
		Refer				= 0x0008,
		Reject				= 0x0010,
		Hangup				= 0x0020,
		Hold				= 0x0040,
		Retrieve			= 0x0080,
		Extend				= 0x0100,
		Transfer			= 0x0200,
		Alternate			= 0x0400,
		Conference			= 0x0800,
        BlindTransfer       = 0x1000,
        CancelPredictive    = 0x2000,
        SupervisorHelp      = 0x4000,
        ListenIn            = 0x8000,
        SendInstantMessage  = 0x10000,
        StartRecord         = 0x20000,
        StopRecord          = 0x40000,
        Overflow            = 0x80000,
        Shelve              = 0x100000,
        Accept              = 0x200000,
        Speak               = 0x400000,
        GetSpeechResponse   = 0x800000
    }
}
