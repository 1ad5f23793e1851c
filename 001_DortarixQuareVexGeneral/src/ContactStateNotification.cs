/*
 * Notifications about contact state changes, from loading and unloading through done, failed,
 * pause, resume, reschedule and delete. Each value is cast from its GeneralEvent member, so the
 * numbers match that enum and the two enums can be cast to each other directly.
 */
namespace Dortarix.QuareVex.General
{
	public enum ContactStateNotification
	{
		Loaded		= (int)GeneralEvent.ContactStateNotificationLoaded,
		Unloaded	= (int)GeneralEvent.ContactStateNotificationUnloaded,
		Done		= (int)GeneralEvent.ContactStateNotificationDone,
		Discarded   = (int)GeneralEvent.ContactStateNotificationDiscarded,
		Failed		= (int)GeneralEvent.ContactStateNotificationFailed,
		NotLoaded	= (int)GeneralEvent.ContactStateNotificationNotLoaded,
		AlreadyLoaded=(int)GeneralEvent.ContactStateNotificationAlreadyLoaded,
		Stopped		= (int)GeneralEvent.ContactStateNotificationStopped,
		Paused		= (int)GeneralEvent.ContactStateNotificationPaused,
		Resumed		= (int)GeneralEvent.ContactStateNotificationResumed,
		Resubmited	= (int)GeneralEvent.ContactStateNotificationResubmited,
		Rescheduled	= (int)GeneralEvent.ContactStateNotificationRescheduled,
		LoadedPaused= (int)GeneralEvent.ContactStateNotificationLoadedPaused,
		Deleted     = (int)GeneralEvent.ContactStateNotificationDeleted
	}
}
