/*
 * A session as callers see it. It holds identity, type, sender and recipient fields, contact and
 * list, requested media, addresses, assigned service and interaction leg. Contact is the only
 * settable property. Most actions take a RemoteCallBackHandler and a state object and return void,
 * so results arrive through the callback. NewEmail, SetBusinessData, SetBusinessOutcome and
 * CancelDeliver take no callback.
 */
using System;
using System.Xml.Serialization;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Shelf;

using Dortarix.Tools;
using Dortarix.Tools.Remoting;

namespace Dortarix.QuareVex.General
{
	public interface ISession
	{

		int SessionID {get;}

		ISessionData SessionData {get;}

		SessionType Type {get;}

		string From { get; }

		string FromAddress { get; }

		string FromDisplayName { get; }

		string To { get; }

		string ToAddress { get; }

		string ToDisplayName { get; }

		ContactIdentifier Contact {get; set;}

		int ContactID {get;}

		int ListID {get;}

		int CallSiteID {get;}

		InteractionMediaType RequestedMediaType {get;}

		IContactAddressList Addresses {get;}

		IService Service {get;}

		IInteractionLeg InteractionLeg { get; }

		int BusinessOutcome {get;}

		int AddressTypeID {get;}

		void Reschedule(RemoteCallBackHandler cb, object state, DateTime rescheduleDate, RescheduleParameters parameters);

		void AssignService(RemoteCallBackHandler cb, object state, IService service, string SNI);

		/// <summary>
		/// noEarlyMedia is required but directCall defaults to false. That default is copied into
		/// each caller at compile time.
		/// </summary>
		void Deliver(RemoteCallBackHandler cb, object state, IAgent agent, bool noEarlyMedia, bool directCall = false);

		/// <summary>
		/// Speak, GetSpeechResponse and Park each take a second handler, eventHandler, besides cb.
		/// They also take a park event context string and a parkSeq number.
		/// </summary>
		void Speak(RemoteCallBackHandler cb, object state, string parkEventContext, SpeechInfo info, string ttsAdapter, string sttAdapter, string dtmf, bool awaitResponse, string displayName, int parkSeq, RemoteCallBackHandler eventHandler);

		void GetSpeechResponse(RemoteCallBackHandler cb, object state, string parkEventContext, string language, string sttAdapter, string dtmf, string displayName, int parkSeq, RemoteCallBackHandler eventHandler);

		void Park(RemoteCallBackHandler cb, object state, string parkEventContext, string url, string displayName, int parkSeq, RemoteCallBackHandler eventHandler);

		void Reject(RemoteCallBackHandler cb, object state, int rejectReponse, int reason);

		void Overflow(RemoteCallBackHandler cb, object state, string sipData, string destination, int reason, bool useRefer, string outgoingAddress, bool noEarlyMedia, int timeout, string chargingNumber, bool anonymous);

		void SendInstantMessage(RemoteCallBackHandler cb, object state, string message);

		void StartRecord(RemoteCallBackHandler cb, object state);
		
		void StopRecord(RemoteCallBackHandler cb, object state);

		IEmail NewEmail(string to);

		void RequestScreenRecord(RemoteCallBackHandler cb, object state);

		void CancelScreenRecord(RemoteCallBackHandler cb, object state);

		void SetBusinessData(string businessDataType, string businessDataValue, double businessDataMeasure1, double businessDataMeasure2, double businessDataMeasure3, DateTime businessDataMeasure4);

		void SetBusinessOutcome(IAgent agent, int businessOutcome);

        void CancelDeliver();
	}

}
