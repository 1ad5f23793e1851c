/*
 * Flags describing a call's notification state. Each member is a distinct bit, so members combine;
 * for example Hold | Recording = 0x1 | 0x4000 = 0x4001.
 */
using System;

namespace Dortarix.QuareVex.General
{
	[Flags]
	public enum NotificationStateAttribute
	{
		/// <summary>
		/// Default is zero and sets no bit. Because of that, HasFlag(Default) returns true for any
		/// value.
		/// </summary>
		Default				= 0x0,
		Hold				= 0x1,
		Transfer			= 0x2,
		Conference			= 0x4,
		RingBack            = 0x8,
		Disconnect          = 0x10,
		Extending           = 0x20,
		Park                = 0x40,
		Local               = 0x80,
		Remote              = 0x100,
		Destroyed           = 0x200,
		Alternated          = 0x400,
		TransferOut			= 0x800,
		Help			    = 0x1000,
		Listening			= 0x2000,
		Recording			= 0x4000,
		HoldAbandoned		= 0x8000,
		DoubleHold			= 0x10000,
		Shelved             = 0x20000,
		RecordFail          = 0x40000
	}
}
