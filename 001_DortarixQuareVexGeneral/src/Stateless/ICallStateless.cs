/*
 * Declares the call-control operations of the stateless remoting surface. Every member names the
 * call by interactionID and callID and also receives an ICall proxy, so the caller supplies all
 * identifying context on each call. Read-only queries (call data, capabilities, SIP identifiers,
 * call state) return values directly. Every action from Accept through Shelve takes a
 * RemoteCallBackHandler and an object state and returns void. Speak, GetSpeechResponse and Park
 * also take a second callback, eventHandler, along with a park event context and a sequence
 * number.
 */
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Stateless
{
	public interface ICallStateless
	{
		ICallData GetCallData(int interactionID, int callID, ICall callProxy);

		ICanDo CanDoOperation(int interactionID, int callID, ICall callProxy);

		/// <summary>
		/// DestroyTelephony is the only void member here without a callback parameter.
		/// </summary>
		void DestroyTelephony(int interactionID, int callID, ICall callProxy);

		string RemoteSIPCallID(int interactionID, int callID, ICall callProxy);

		string LocalSIPCallID(int interactionID, int callID, ICall callProxy);

		string SIPData(int interactionID, int callID, ICall callProxy);

		void Accept(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		void Deliver(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int externalContextID, string deliverTo, DeliverParameters parameters);

		void CancelDeliver(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		void Overflow(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int externalContextID, OverflowParameters parameters);

		/// <summary>
		/// The eventHandler is a second RemoteCallBackHandler, distinct from cb and passed in the
		/// same call. It travels with parkEventContext and parkSeq, and the same three parameters
		/// recur on GetSpeechResponse and Park.
		/// </summary>
		void Speak(
			int interactionID, 
			int callID, 
			ICall callProxy, 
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

		/// <summary>
		/// Differs from Speak by taking a language string in place of SpeechInfo, ttsAdapter and
		/// awaitResponse.
		/// </summary>
		void GetSpeechResponse(
			int interactionID, 
			int callID, 
			ICall callProxy, 
			RemoteCallBackHandler cb, 
			object state, 
			string parkEventContext,
			string language,
			string sttAdapter,
			string dtmf,
			string displayName,
			int parkSeq,
			RemoteCallBackHandler eventHandler);

		/// <summary>
		/// Park takes a url instead of speech parameters but keeps displayName, parkSeq and
		/// eventHandler.
		/// </summary>
		void Park(
			int interactionID, 
			int callID, 
			ICall callProxy, 
			RemoteCallBackHandler cb, 
			object state, 
			string parkEventContext, 
			string  url, 
			string displayName,
			int parkSeq,
			RemoteCallBackHandler eventHandler);

		void SendInstantMessage(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, string message);

		void SendInstantMessageStatus(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, string status);

		void Refer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, string referTo);

		void Reject(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int rejectReason);

		void Hangup(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		void Hold(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, HoldParameters parameters);    
    
		void Retrieve(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		/// <summary>
		/// Extend takes its options as explicit arguments rather than a parameter object.
		/// disconnectOnRecordingFail is a nullable bool, so null is a third value besides true and
		/// false.
		/// </summary>
		void Extend(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool? disconnectOnRecordingFail, bool showAutomaticRecording);

		/// <summary>
		/// This Transfer takes a nullable useRefer, while the next overload bundles its options in
		/// TransferParameters.
		/// </summary>
		void Transfer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, bool? useRefer);

		void Transfer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, TransferParameters parameters);

		void Alternate(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		void Conference(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state);

		/// <summary>
		/// BlindTransfer has three forms: this one with BlindTransferParameters, and two with
		/// explicit arguments that differ only by the trailing bool useRefer.
		/// </summary>
		void BlindTransfer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, BlindTransferParameters parameters);

		void BlindTransfer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording, bool useRefer);

        /// <summary>
        /// Identical to the previous overload, minus useRefer.
        /// </summary>
        void BlindTransfer(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording);

		void CancelPredictive(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, bool cancelConnected);

		/// <summary>
		/// helpTo is a non-generic ArrayList, so its element type is not checked at compile time.
		/// </summary>
		void SupervisorHelp(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, string sipData, System.Collections.ArrayList helpTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType);

		void ListenIn(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, string chargingNumber, bool anonymousCall, string inOutgoingAddress);

		/// <summary>
		/// StartRecord and StopRecord each carry a flag tied to automatic recording:
		/// isAutomaticRecord and stopAutomaticRecording.
		/// </summary>
		void StartRecord(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, bool? disconnectOnRecordingFail, bool isAutomaticRecord);

		void StopRecord(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, bool stopAutomaticRecording);

		void Shelve(int interactionID, int callID, ICall callProxy, RemoteCallBackHandler cb, object state, ShelveParameters parameters);

		/// <summary>
		/// CallState and StateAttribute return notification state synchronously, unlike the
		/// callback-based actions above.
		/// </summary>
		NotificationCallState CallState(int interactionID, int callID, ICall callProxy);

		NotificationStateAttribute StateAttribute(int interactionID, int callID, ICall callProxy);
	}
}
