/*
 * A calling device, identified by its SIP address, that places outgoing calls and supervisor-help
 * calls. Two bool methods report whether each kind of call is allowed. The Dial and SupervisorHelp
 * overloads return nothing and take a RemoteCallBackHandler and a state object as their first two
 * arguments. The positional Dial overloads share one long argument order and differ only in which
 * optional settings they include.
 */
using System.Collections;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Serialization;

namespace Dortarix.QuareVex.General
{
	public interface IDevice
	{
        string SipAddress { get; }

        /// <summary>
        /// These checks belong to the device; the per-call checks sit on ICanDo, which has its own
        /// CanDoSupervisorHelp.
        /// </summary>
        bool CanDoDial();
		bool CanDoSupervisorHelp();

        /// <summary>
        /// Compact overload that bundles the dialing options into one DialParameters object instead
        /// of a long positional list.
        /// </summary>
        void Dial(RemoteCallBackHandler cb, object state,
		          int externalFromContextID,
		          int externalToContextID,
		          string toAddress,
                  DialParameters parameters);

		/// <summary>
		/// The nullable bools accept null as well as true or false, and what null means is up to
		/// the implementation. This form has no disconnectOnRecordingFail but ends with an
		/// IService.
		/// </summary>
		void Dial(RemoteCallBackHandler cb, object state,
				  int externalFromContextID,
				  int externalToContextID,
				  string sipData,
				  string outgoingAddress,
				  string chargingNumber,
					bool? anonymousCall,
				  string audioPrefix,
				  string videoPrefix,
				  string toAddress,
				  InteractionMediaType requestedMediaType,
					SessionType sessionType,
				  int internalAnswerTimeout,
				  int remoteAnswerTimeout,
				  bool detectVoiceMail,
				  string voiceMailRegularExpression,
				  ArrayList forwardReasons,
					bool? record,
					bool? showAutomaticRecording,
					IService service
				);

		/// <summary>
		/// Initiates a phone call on the device to the specified address.
		/// </summary>
		/// <param name="externalFromContextID"></param>
		/// <param name="externalToContextID"></param>
		/// <param name="sipData"></param>
		/// <param name="outgoingAddress"></param>
		/// <param name="toAddress"></param>
		void Dial(RemoteCallBackHandler cb, object state,
		          int externalFromContextID,
		          int externalToContextID,
		          string sipData,
		          string outgoingAddress,
		          string chargingNumber,
					bool? anonymousCall,
				  string audioPrefix,
				  string videoPrefix,
				  string toAddress,
		          InteractionMediaType requestedMediaType,
					SessionType sessionType,
				  int internalAnswerTimeout,
				  int remoteAnswerTimeout,
				  bool detectVoiceMail,
				  string voiceMailRegularExpression,
				  ArrayList forwardReasons,
					bool? record,
					bool? disconnectOnRecordingFail,
					bool? showAutomaticRecording,
                    IService service
				);

		/// <summary>
		/// Same list as the fullest form, including disconnectOnRecordingFail, but without the
		/// trailing IService.
		/// </summary>
		void Dial(RemoteCallBackHandler cb, object state,
				  int externalFromContextID,
				  int externalToContextID,
				  string sipData,
				  string outgoingAddress,
				  string chargingNumber,
					bool? anonymousCall,
				  string audioPrefix,
				  string videoPrefix,
				  string toAddress,
				  InteractionMediaType requestedMediaType,
					SessionType sessionType,
				  int internalAnswerTimeout,
				  int remoteAnswerTimeout,
				  bool detectVoiceMail,
				  string voiceMailRegularExpression,
				  ArrayList forwardReasons,
					bool? record,
					bool? disconnectOnRecordingFail,
					bool? showAutomaticRecording
		);

		/// <summary>
		/// Has neither disconnectOnRecordingFail nor IService. Many neighbouring parameters share a
		/// type (strings, ints, bool?), so swapping two of them still compiles, and positional
		/// calls need care.
		/// </summary>
		void Dial(RemoteCallBackHandler cb, object state,
				  int externalFromContextID,
				  int externalToContextID,
				  string sipData,
				  string outgoingAddress,
				  string chargingNumber,
					bool? anonymousCall,
				  string audioPrefix,
				  string videoPrefix,
				  string toAddress,
				  InteractionMediaType requestedMediaType,
					SessionType sessionType,
				  int internalAnswerTimeout,
				  int remoteAnswerTimeout,
				  bool detectVoiceMail,
				  string voiceMailRegularExpression,
				  ArrayList forwardReasons,
					bool? record,
					bool? showAutomaticRecording
				);

		/// <summary>
		/// Shortest positional form: it has no chargingNumber or anonymousCall, and record and
		/// showAutomaticRecording are plain bool, so null cannot be passed.
		/// </summary>
		void Dial(RemoteCallBackHandler cb, object state,
				  int externalFromContextID,
				  int externalToContextID,
				  string sipData,
				  string outgoingAddress,
				  string audioPrefix,
				  string videoPrefix,
				  string toAddress,
				  InteractionMediaType requestedMediaType,
					SessionType sessionType,
				  int internalAnswerTimeout,
				  int remoteAnswerTimeout,
				  bool detectVoiceMail,
				  string voiceMailRegularExpression,
				  ArrayList forwardReasons,
					bool record,
					bool showAutomaticRecording
				);

		/// <summary>
		/// Supervisor-help call aimed at the entries of helpTo, an untyped ArrayList. Here
		/// anonymousCall is a plain bool, unlike the nullable one in Dial.
		/// </summary>
		void SupervisorHelp(RemoteCallBackHandler cb, object state,
		                    int externalFromContextID,
		                    string sipData,
		                    string outgoingAddress,
		                    string chargingNumber,
						  bool anonymousCall,
				  string audioPrefix,
				  string videoPrefix,
		                    ArrayList helpTo,
		                    InteractionMediaType requestedMediaType
		);
		
		/// <summary>
		/// The same request without chargingNumber or anonymousCall.
		/// </summary>
		void SupervisorHelp(RemoteCallBackHandler cb, object state,
		                    int externalFromContextID,
		                    string sipData,
		                    string outgoingAddress,
				  string audioPrefix,
				  string videoPrefix,
		                    ArrayList helpTo,
		                    InteractionMediaType requestedMediaType
		);
	}
}
