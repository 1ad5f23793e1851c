/*
 * Defines a set of agent permission flags backed by a 64-bit integer, one bit per action and media
 * kind, so permissions combine with bitwise OR and are tested with a mask or HasFlag.
 */
using System;

namespace Dortarix.QuareVex.General
{
	[Flags]
	public enum IAgentCanDo : long
	{
		None = 0L,
		[Obsolete]
		ShelfAndPickup = 1L,
		[Obsolete]
		PickupNextAudioVideo = 2L,
		PickupNextIM = 4L,
		PickupNextEmail = 8L,
		NewEmail = 16L,
		PickupNextSocialMedia = 32L,
		PickupNextData = 64L,
		/// <summary>
		/// Example: PickupVoice | PickupEmail is 128 + 256 = 384, and masking 384 with PickupIM
		/// (512) gives 0.
		/// </summary>
		PickupVoice = 128L,
		PickupEmail = 256L,
		PickupIM = 512L,
		PickupData = 1024L,
		PickupSocialMedia = 2048L,
		PickupNextVoice = 4096L,
		UnShelveVoicePublic = 8192L,
		UnShelveVoicePrivate = 16384L,
		UnShelveEmailPublic = 32768L,
		UnShelveEmailPrivate = 65536L,
		UnShelveDataPublic = 131072L,
		UnShelveDataPrivate = 262144L,
		UnShelveIMPublic = 524288L,
		UnShelveIMPrivate = 1048576L,
		UnShelveSocialMediaPublic = 2097152L,
		UnShelveSocialMediaPrivate = 4194304L,
		EnqueueVoicePublic = 8388608L,
		EnqueueVoicePrivate = 16777216L,
		EnqueueEmailPublic = 33554432L,
		EnqueueEmailPrivate = 67108864L,
		EnqueueDataPublic = 134217728L,
		EnqueueDataPrivate = 268435456L,
		EnqueueIMPublic = 536870912L,
		EnqueueIMPrivate = 1073741824L,
		/// <summary>
		/// From here the values exceed the int range (this one is 2^31), which is why the enum is
		/// backed by long.
		/// </summary>
		EnqueueSocialMediaPublic = 2147483648L,
		EnqueueSocialMediaPrivate = 4294967296L,
		ShelveVoicePublic = 8589934592L,
		ShelveVoicePrivate = 17179869184L,
		ShelveEmailPublic = 34359738368L,
		ShelveEmailPrivate = 68719476736L,
		ShelveDataPublic = 137438953472L,
		ShelveDataPrivate = 274877906944L,
		ShelveIMPublic = 549755813888L,
		ShelveIMPrivate = 1099511627776L,
		ShelveSocialMediaPublic = 2199023255552L,
		/// <summary>
		/// The highest bit used is 2^42, which leaves room for more flags within the long.
		/// </summary>
		ShelveSocialMediaPrivate = 4398046511104L
	}
}
