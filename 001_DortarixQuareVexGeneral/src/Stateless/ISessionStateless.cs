/*
 * Declares session operations keyed only by an integer sessionID, with no proxy argument. Queries
 * for addresses, contact, service, leg and business outcome return values directly. Routing,
 * speech, parking, recording and rescheduling actions take a RemoteCallBackHandler and a state
 * object. The setters, NewEmail and CancelDeliver are synchronous and take no callback.
 */
using System;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface ISessionStateless
	{
		ISessionData GetSessionData(int sessionID);

		/// <summary>
		/// GetType(int) overloads object.GetType(), which takes no arguments, so both stay callable
		/// on an implementing object.
		/// </summary>
		SessionType GetType(int sessionID);

		/// <summary>
		/// GetFrom has separate Address and DisplayName variants, and GetTo mirrors the same three
		/// forms.
		/// </summary>
		string GetFrom(int sessionID);

		string GetFromAddress(int sessionID);

		string GetFromDisplayName(int sessionID);

		string GetTo(int sessionID);

		string GetToAddress(int sessionID);

		string GetToDisplayName(int sessionID);

		ContactIdentifier GetContactID(int sessionID);
		int GetCallSiteID(int sessionID);

		void SetContactID(int sessionID, ContactIdentifier contact);

		InteractionMediaType GetRequestedMediaType(int sessionID);

		IContactAddressList GetAddresses(int sessionID);

		IService GetService(int sessionID);

		IInteractionLeg GetInteractionLeg(int sessionID);

		int GetBusinessOutcome(int sessionID);

		/// <summary>
		/// The first of two SetBusinessOutcome overloads; the later one also takes an IAgent, and
		/// its outcome parameter is named businessOutcome.
		/// </summary>
		void SetBusinessOutcome(int sessionID, int outcome);

		int GetAddressTypeID(int sessionID);

		void AssignService(int sessionID, RemoteCallBackHandler cb, object state, IService service, string SNI);

		void Deliver(int sessionID, RemoteCallBackHandler cb, object state, IAgent agent, bool noEarlyMedia);
		/// <summary>
		/// Adds a directCall flag to the Deliver above.
		/// </summary>
		void Deliver(int sessionID, RemoteCallBackHandler cb, object state, IAgent agent, bool noEarlyMedia, bool directCall);

		void Speak(
			int sessionID, 
			RemoteCallBackHandler cb, 
			object state, 
			string parkEventContext, 
			SpeechInfo info, 
			string ttsAdapter, 
			string sttAdapter,
			string dtmf, 
			bool awaitResponse, 
			string displayName,
			int parkSeq,
			RemoteCallBackHandler eventHandler);

		void GetSpeechResponse(
			int sessionID, 
			RemoteCallBackHandler cb, 
			object state, 
			string parkEventContext,
			string language,
			string sttAdapter,
			string dtmf,
			string displayName,
			int parkSeq,
			RemoteCallBackHandler eventHandler);

		void Park(
			int sessionID, 
			RemoteCallBackHandler cb, 
			object state, 
			string parkEventContext, 
			string  url, 
			string displayName,
			int parkSeq,
			RemoteCallBackHandler eventHandler);

		void Reject(int sessionID, RemoteCallBackHandler cb, object state, int rejectResponse, int reason);

		/// <summary>
		/// Overflow takes its options as explicit arguments, including an int timeout and flags for
		/// REFER use, early media and anonymous calling.
		/// </summary>
		void Overflow(int sessionID, RemoteCallBackHandler cb, object state, string sipData, string destination, int reason, bool useRefer, string outgoingAddress, bool noEarlyMedia, int timeout, string chargingnumber, bool anonymous);

		void SendInstantMessage(int sessionID, RemoteCallBackHandler cb, object state, string message) ;

		void StartRecord(int sessionID, RemoteCallBackHandler cb, object state);

		void StopRecord(int sessionID, RemoteCallBackHandler cb, object state);

		IEmail NewEmail(int sessionID, string to);

		void RequestScreenRecord(int sessionID, RemoteCallBackHandler cb, object state);
		
		void CancelScreenRecord(int sessionID, RemoteCallBackHandler cb, object state);

		void Reschedule(int sessionID, RemoteCallBackHandler cb, object state, DateTime rescheduleDate, RescheduleParameters parameters);
		
		/// <summary>
		/// The first three business measures are doubles; the fourth is a DateTime.
		/// </summary>
		void SetBusinessData(int sessionID, string businessDataType, string businessDataValue, double businessDataMeasure1, double businessDataMeasure2, double businessDataMeasure3, DateTime businessDataMeasure4);

		void SetBusinessOutcome(int sessionID, IAgent agent, int businessOutcome);

		/// <summary>
		/// Unlike Deliver, CancelDeliver takes no callback or state.
		/// </summary>
		void CancelDeliver(int sessionID);
	}
}
