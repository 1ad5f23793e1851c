/*
 * Forwards call-control commands and call queries to a remote side through the request helpers
 * inherited from StackedProxy. Every member sends an operation name, then interactionID, the base
 * ID and the inner object cast to ICall. Queries go through SyncRequest and cast the object that
 * comes back. Commands go through AsyncRequest with a RemoteCallBackHandler and caller state. Most
 * overloads only fill in defaults and pass control down to one overload per operation that
 * actually sends. The only state this class adds is interactionID, which is kept across
 * serialization under the InteractionID key.
 */
using Dortarix.QuareVex.General.Stateless;
using Dortarix.QuareVex.General.Remoting;
using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.Tools;
using System.Web;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable()]
    public class CallProxy : StackedProxy<ICallStateless>, ICall, IInteractionLeg
    {
        /// <summary>
        /// Set once by either constructor and sent as the first value of every request;
        /// GetObjectData writes it and the serialization constructor reads it back, and GetInt32
        /// throws a SerializationException if the key is missing.
        /// </summary>
        protected int interactionID;
        #region Constructors

        public CallProxy(int interactionID, int callID, int componentID, ICall callProxy)
            : base(callID, componentID, callProxy)
        {
            this.interactionID = interactionID;
        }

        /// <summary>
        /// Used by the formatter on deserialization: the base restores its own fields first, then
        /// the InteractionID entry written by GetObjectData is read back.
        /// </summary>
        protected CallProxy(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            this.interactionID = info.GetInt32("InteractionID");
        }
        #endregion

        #region Properties

        public int InteractionID
        {
            get { return interactionID; }
        }
        
        /// <summary>
        /// Exposes the ID held by the base class, the same number sent as the second value of every
        /// request below.
        /// </summary>
        public int InteractionLegID
        {
            get { return this.ID; }
        }

        public InteractionMediaType InteractionMediaType
        {
            get
            {
                // The reply is kept in a local so that only one remote round trip is made and the
                // null check and the read act on the same object; a null reply maps to Unknown
                // instead of throwing.
                ICallData callData = this.CallData;
                return (callData == null) ? InteractionMediaType.Unknown : callData.InteractionMediaType;
            }
        }

        public ICallData CallData
        {
            // Each read sends a new synchronous request and nothing is cached, so a caller needing
            // several fields should hold on to the returned object. A literal name is used because
            // MethodBase.GetCurrentMethod inside a getter yields get_CallData, not CallData.
            get { return (ICallData)SyncRequest("GetCallData", interactionID, ID, (ICall)proxy); }
        }

        #endregion

        #region Public Methods


        /// <summary>
        /// The operation key is the method's own name from MethodBase.GetCurrentMethod, so renaming
        /// this method, or any method below that uses the same pattern, changes the key the remote
        /// side receives.
        /// </summary>
        public ICanDo CanDoOperation()
        {
            return (ICanDo)SyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy);
        }

        public void DestroyTelephony()
        {
            // Sent with no callback or state, so this proxy gives the caller no completion notice.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy);
        }

        public string RemoteSIPCallID
        {
            // The SIP getters use literal names for the same reason as CallData; the cast to
            // string lets a null reply through unchanged.
            get { return (string)SyncRequest("RemoteSIPCallID", interactionID, ID, (ICall)proxy); }
        }

        public string LocalSIPCallID
        {
            get { return (string)SyncRequest("LocalSIPCallID", interactionID, ID, (ICall)proxy); }
        }

        public string SIPData
        {
            get { return (string)SyncRequest("SIPData", interactionID, ID, (ICall)proxy); }
        }

        public void Deliver(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo, string displayName, int localAnswerTimeout, bool record, bool inShowAutomaticRecording, bool noEarlyMedia)
        {
            // Adds a null disconnectOnRecordingFail; the next overload then adds null
            // outgoingAddress, chargingNumber and anonymous.
            Deliver(cb, state, externalContextID, sipData, deliverTo,
                displayName, localAnswerTimeout, record, null, inShowAutomaticRecording, noEarlyMedia);
        }

        public void Deliver(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo,
            string displayName, int localAnswerTimeout, bool record, bool? disconnectOnRecordingFail, bool inShowAutomaticRecording, bool noEarlyMedia)
        {
            Deliver(cb, state, externalContextID, sipData, deliverTo, displayName, localAnswerTimeout, record, disconnectOnRecordingFail,
                inShowAutomaticRecording, noEarlyMedia, null, null, null);
        }
        public void Deliver(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string deliverTo,
            string displayName, int localAnswerTimeout, bool record, bool? disconnectOnRecordingFail, bool inShowAutomaticRecording, bool noEarlyMedia,
            string outgoingAddress, string chargingNumber, bool? anonymous)
        {
            // Packs the loose values into one DeliverParameters while deliverTo stays separate;
            // for example, the ten-argument form ends here with DisconnectOnRecordingFail,
            // OutgoingAddress, ChargingNumber and Anonymous all null.
            Deliver(cb, state, externalContextID, deliverTo, new DeliverParameters()
            {
                SIPData = sipData,
                DisplayName = displayName,
                LocalAnswerTimeout = localAnswerTimeout,
                Record = record,
                DisconnectOnRecordingFail = disconnectOnRecordingFail,
                ShowAutomaticRecording = inShowAutomaticRecording,
                NoEarlyMedia = noEarlyMedia,
                OutgoingAddress = outgoingAddress,
                ChargingNumber = chargingNumber,
                Anonymous = anonymous
            });
        }

        public void Deliver(RemoteCallBackHandler cb, object state, int externalContextID, string deliverTo, DeliverParameters optionalParameters)
        {
            // The only Deliver overload that sends, so the remote side always receives one
            // argument shape under the Deliver key: externalContextID, deliverTo and the
            // parameters object.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, externalContextID, deliverTo, optionalParameters);
        }


        public void Overflow(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string overflowTo, string outgoingAddress, int remoteAnswerTimeout, bool useRefer, bool noEarlyMedia)
        {
            // Fills chargingNumber with null and anonymousCall with false before passing down.
            Overflow(cb, state, externalContextID, sipData, overflowTo,
                outgoingAddress, (string)null, false, remoteAnswerTimeout, useRefer, noEarlyMedia);
        }

        public void Overflow(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string overflowTo, string outgoingAddress,
            string chargingNumber, bool anonymousCall, int remoteAnswerTimeout, bool useRefer, bool noEarlyMedia)
        {
            // overflowTo goes to the OverflowParameters constructor and everything else into its
            // properties, so every Overflow variant reaches the sending overload as a single
            // object.
            Overflow(cb, state, externalContextID, new OverflowParameters(overflowTo) { SIPData = sipData, OutgoingAddress = outgoingAddress, ChargingNumber = chargingNumber, AnonymousCall = anonymousCall, RemoteAnswerTimeout = remoteAnswerTimeout, UseRefer = useRefer, NoEarlyMedia = noEarlyMedia });
        }

        public void Overflow(RemoteCallBackHandler cb, object state, int externalContextID, OverflowParameters parameters)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, externalContextID, parameters);
        }

        public void Park(RemoteCallBackHandler cb, object inState,
                string inParkEventContext, string url, string displayName, int inParkSeq, RemoteCallBackHandler inEventHandler)
        {
            // Carries two handlers: cb with inState in the usual completion slot, and
            // inEventHandler last, after the park context and sequence number.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, inState,
                inParkEventContext, url, displayName, inParkSeq, inEventHandler);
        }

        public void Speak(RemoteCallBackHandler cb, object state, string parkEventContext,
            SpeechInfo info, string ttsAdapter, string sttAdapter, string dtmf,
            bool awaitResponse, string displayName, int parkSeq, RemoteCallBackHandler eventHandler)
        {
            // The values are passed by position after the method name, so reordering them here
            // changes what the remote side finds in each slot; the same holds for
            // GetSpeechResponse.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, parkEventContext,
                info, ttsAdapter, sttAdapter, dtmf,
                awaitResponse, displayName, parkSeq, eventHandler);
        }

        public void GetSpeechResponse(RemoteCallBackHandler cb, object state, string parkEventContext,
            string language, string sttAdapter, string dtmf,
            string displayName, int parkSeq, RemoteCallBackHandler eventHandler)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, parkEventContext,
                language, sttAdapter, dtmf,
                displayName, parkSeq, eventHandler);
        }

        public void SendInstantMessage(RemoteCallBackHandler cb, object state, string message)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, message);
        }

        public void SendInstantMessageStatus(RemoteCallBackHandler cb, object state, string status)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, status);
        }

        public void Refer(RemoteCallBackHandler cb, object state, string referTo)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, referTo);
        }

        public void Reject(RemoteCallBackHandler cb, object state, int rejectReason)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, rejectReason);
        }

        public void Hangup(RemoteCallBackHandler cb, object state)
        {
           AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }

        public void Hold(RemoteCallBackHandler cb, object state, string audioFile, string videoFile)
        {
            // Wraps the two media file names in HoldParameters, so both Hold forms send the same
            // key and argument shape.
            Hold(cb, state, new HoldParameters { AudioFile = audioFile, VideoFile = videoFile });
        }

        public void Hold(RemoteCallBackHandler cb, object state, HoldParameters parameters)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, parameters);
        }

        public void Retrieve(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }

        public void Extend(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile,
                    string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall,
                    string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool showAutomaticRecording)
        {
            // Adds a null disconnectOnRecordingFail and sends through the sixteen-argument
            // overload.
            Extend(cb, state, externalContextID, sipData, extendTo, audioFile, videoFile, outgoingAddress, chargingNumber, anonymousCall, audioPrefix, videoPrefix, requestedMediaType, remoteAnswerTimeout, null, showAutomaticRecording);
        }
        public void Extend(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile,
                    string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool showAutomaticRecording)
        {
            // The form without charging options: chargingNumber becomes null, anonymousCall false
            // and disconnectOnRecordingFail null.
            Extend(cb, state, externalContextID, sipData, extendTo, audioFile, videoFile, outgoingAddress, null, false, audioPrefix, videoPrefix, requestedMediaType,
                remoteAnswerTimeout, null, showAutomaticRecording);
        }
        public void Extend(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile,
            string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, int remoteAnswerTimeout,
            bool? disconnectOnRecordingFail, bool showAutomaticRecording)
        {
            Extend(cb, state, externalContextID, sipData, extendTo, audioFile, videoFile, outgoingAddress, null, false,
                audioPrefix, videoPrefix, requestedMediaType, remoteAnswerTimeout, disconnectOnRecordingFail, showAutomaticRecording);
        }



        public void Extend(RemoteCallBackHandler cb, object inState,
                    int inExternalContextID,
                    string inSIPData,
                    string extendTo,
                    string audioFile,
                    string videoFile,
                    string audioPrefix,
                    string videoPrefix,
                    InteractionMediaType requestedMediaType,
            int remoteAnswerTimeout)
        {
            // Shortest Extend: passes an empty outgoingAddress and showAutomaticRecording true to
            // the thirteen-argument overload. That overload then adds a null chargingNumber, a
            // false anonymousCall and a null disconnectOnRecordingFail.
            Extend(cb, inState,
                    inExternalContextID,
                    inSIPData,
                    extendTo,
                    audioFile,
                    videoFile,
                    string.Empty,
                    audioPrefix,
                    videoPrefix,
                    requestedMediaType,
                    remoteAnswerTimeout, true);
        }

        public void Extend(RemoteCallBackHandler cb, object state, int externalContextID, string sipData, string extendTo, string audioFile,
                   string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall,
                   string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, int remoteAnswerTimeout, bool? disconnectOnRecordingFail, bool showAutomaticRecording)
        {
            // The only Extend that sends; every shorter overload ends here, so the remote side
            // always receives sixteen values after the leg identifiers.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, externalContextID, sipData, extendTo,
                audioFile, videoFile, outgoingAddress, chargingNumber, anonymousCall, audioPrefix, videoPrefix, requestedMediaType,
                remoteAnswerTimeout, disconnectOnRecordingFail, showAutomaticRecording);
        }


        public void Transfer(RemoteCallBackHandler cb, object state)
        {
            // Transfer(cb, state) sends UseRefer as false, not null. Transfer(cb, state, useRefer)
            // leaves StopRecordingOnTransferOut null.
            this.Transfer(cb, state, false);
        }
        public void Transfer(RemoteCallBackHandler cb, object state, bool? useRefer)
        {
            this.Transfer(cb, state, useRefer, null);
        }
        public void Transfer(RemoteCallBackHandler cb, object state, bool? useRefer, bool? stopRecordingOnTransferOut)
        {
            // Both flags travel in a TransferParameters object, so all Transfer forms reach the
            // remote side with one shape.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, new TransferParameters() { UseRefer = useRefer, StopRecordingOnTransferOut = stopRecordingOnTransferOut });
        }


        public void Alternate(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }
        

        public void Conference(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }

        
        /// <summary>
        /// Unlike Deliver and Overflow, three BlindTransfer overloads send directly: this one with
        /// a parameters object, one with useRefer appended and one without it. The remote side
        /// therefore gets three argument shapes under the same key.
        /// </summary>
        public void BlindTransfer(RemoteCallBackHandler cb, object state, BlindTransferParameters parameters)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, parameters);
        }

        public void BlindTransfer(RemoteCallBackHandler cb, object state, int externalContextID, string sipData,
            string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix,
            string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording, bool useRefer)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state,
                externalContextID, sipData, transferTo, audioFile, videoFile, outgoingAddress, chargingNumber,
                anonymousCall, audioPrefix, videoPrefix, remoteAnswerTimeout, showAutomaticRecording, useRefer);
        }

        public void BlindTransfer(RemoteCallBackHandler cb, object state, int externalContextID, string sipData,
            string transferTo, string audioFile, string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix,
            string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state,
                externalContextID, sipData, transferTo, audioFile, videoFile, outgoingAddress, chargingNumber,
                anonymousCall, audioPrefix, videoPrefix, remoteAnswerTimeout, showAutomaticRecording);
        }

        public void BlindTransfer(RemoteCallBackHandler cb, object state, int externalContextID, string sipData,
            string transferTo, string audioFile, string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, int remoteAnswerTimeout, bool showAutomaticRecording)
        {
            BlindTransfer(cb, state, externalContextID, sipData, transferTo, audioFile, videoFile, outgoingAddress, null, false, audioPrefix,
                videoPrefix, remoteAnswerTimeout, showAutomaticRecording);
        }

        public void BlindTransfer(RemoteCallBackHandler cb, object state, int externalContextID, string sipData,
            string transferTo, string audioFile, string videoFile, string audioPrefix, string videoPrefix, int remoteAnswerTimeout)
        {
            // Sets an empty outgoingAddress and showAutomaticRecording true. The next overload
            // then sets a null chargingNumber and a false anonymousCall, ending in the form that
            // sends without useRefer.
            BlindTransfer(cb, state, externalContextID, sipData, transferTo,
                audioFile, videoFile, string.Empty, audioPrefix, videoPrefix,
                remoteAnswerTimeout, true);
        }

        public void CancelPredictive(RemoteCallBackHandler cb, object state, bool cancelConnected)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, cancelConnected);
        }

        public void CancelPredictive(RemoteCallBackHandler cb, object state)
        {
            // Defaults cancelConnected to true.
            CancelPredictive(cb, state, true);
        }

        public void SupervisorHelp(RemoteCallBackHandler cb, object state, string sipData, System.Collections.ArrayList helpTo, string audioFile,
            string videoFile, string outgoingAddress, string chargingNumber, bool anonymousCall, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType)
        {
            // helpTo is a non-generic ArrayList passed on as it stands, with no check on its
            // element types.
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, sipData, helpTo, audioFile,
                videoFile, outgoingAddress, chargingNumber, anonymousCall, audioPrefix, videoPrefix, requestedMediaType);
        }

        public void SupervisorHelp(RemoteCallBackHandler cb, object state, string sipData, System.Collections.ArrayList helpTo, string audioFile,
            string videoFile, string outgoingAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType)
        {
            // Fills chargingNumber with null and anonymousCall with false.
            SupervisorHelp(cb, state, sipData, helpTo, audioFile, videoFile, outgoingAddress, null, false, audioPrefix, videoPrefix, requestedMediaType);
        }

        public void ListenIn(RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, string chargingNumber, bool anonymousCall, string inOutgoingAddress)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, listenerAddress, audioPrefix, videoPrefix, requestedMediaType, chargingNumber, anonymousCall, inOutgoingAddress);
        }

        public void ListenIn(RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType, string chargingNumber, bool anonymousCall)
        {
            // The ListenIn defaults build up step by step: the shortest form uses
            // DefaultGlobalPrefix for both prefixes and Audio media, the next adds an empty
            // chargingNumber and false anonymousCall, and this one an empty outgoing address.
            // These defaults are empty strings, unlike the null chargingNumber used by Extend and
            // SupervisorHelp.
            ListenIn(cb, state, listenerAddress, audioPrefix, videoPrefix, requestedMediaType, chargingNumber, anonymousCall, string.Empty);
        }
        public void ListenIn(RemoteCallBackHandler cb, object state, string listenerAddress, string audioPrefix, string videoPrefix, InteractionMediaType requestedMediaType)
        {
            ListenIn(cb, state, listenerAddress, audioPrefix, videoPrefix, requestedMediaType, string.Empty, false);
        }
        public void ListenIn(RemoteCallBackHandler cb, object state, string listenerAddress)
        {
            ListenIn(cb, state, listenerAddress, Define.DefaultGlobalPrefix, Define.DefaultGlobalPrefix, InteractionMediaType.Audio);
        }

        public void StartRecord(RemoteCallBackHandler cb, object state)
        {
            // disconnectOnRecordingFail stays null, and isAutomaticRecord stays false unless it is
            // given.
            StartRecord(cb, state, null, false);
        }
        public void StartRecord(RemoteCallBackHandler cb, object state, bool isAutomaticRecord)
        {
            StartRecord(cb, state, null, isAutomaticRecord);
        }
        public void StartRecord(RemoteCallBackHandler cb, object state, bool? disconnectOnRecordingFail, bool isAutomaticRecord)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, disconnectOnRecordingFail, isAutomaticRecord);
        }

        public void StopRecord(RemoteCallBackHandler cb, object state)
        {
            // Passes false, so only the explicit overload can ask to stop automatic recording.
            StopRecord(cb, state, false);
        }
        public void StopRecord(RemoteCallBackHandler cb, object state, bool stopAutomaticRecording)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, stopAutomaticRecording);
        }

        public void CancelDeliver(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base data is written first, then InteractionID under the key the serialization
            // constructor reads.
            base.GetObjectData(info, context);
            info.AddValue("InteractionID", this.interactionID);
        }

        public void Shelve(RemoteCallBackHandler cb, object state, ShelveParameters parameters)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state, parameters);
        }

        public void Accept(RemoteCallBackHandler cb, object state)
        {
            AsyncRequest(MethodBase.GetCurrentMethod().Name, interactionID, ID, (ICall)proxy, cb, state);
        }

        #endregion

        #region "GeneralBackInfo"

        public NotificationCallState CallState
        {
            // Fetched remotely on every read and unboxed to the enum, so a null reply or a reply
            // of another type throws at this cast; StateAttribute works the same way.
            get { return (NotificationCallState)SyncRequest("CallState", interactionID, ID, (ICall)proxy); }
        }

        public NotificationStateAttribute StateAttribute
        {
            get { return (NotificationStateAttribute)SyncRequest("StateAttribute", interactionID, ID, (ICall)proxy); }
        }
        #endregion
    }
}
