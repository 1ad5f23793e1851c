using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General.Stateless;
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    /// <summary>
    /// Proxy del Device
    /// </summary>
    [Serializable()]
    public class DeviceProxy : StackedProxy<IDeviceStateless>,
                               IDevice, ISerializable
    {
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sipAddress">Dirección del device</param>
        public DeviceProxy(string sipAddress, int componentID, IDevice deviceProxy): base(-1, componentID, deviceProxy)
        {
            // The address is stored without checking. The first base argument is fixed at -1 for
            // every device proxy built this way. The address is what identifies the device in
            // every remote request below.
            this.sipAddress = sipAddress;
        }

        /// <summary>
        /// Deserializer
        /// </summary>
        protected DeviceProxy(SerializationInfo info,
                              StreamingContext context) : base(info,
                                                               context)
        {
            // This reads the value under the key written in GetObjectData. If the stream has no
            // "sipAddress" entry, GetString throws SerializationException, so data written without
            // this key cannot be read back by this type.
            sipAddress = info.GetString("sipAddress");
        }

        #endregion
        #region Properties

        /// <summary>
        /// Sip Address
        /// </summary>
        public string SipAddress
        {
            get
            {
                // This returns the address given at construction or restored by deserialization.
                // There is no setter, so it only changes through the protected field.
                return sipAddress;
            }
        }
        #endregion
        #region IDevice

        /// <summary>
        /// Indica si el Device puede realizar una llamada
        /// </summary>
        public bool CanDoDial()
        {
            // The remote method is named by reflection from this method's own name, so renaming
            // CanDoDial breaks the remote call even though it still compiles. The reply is unboxed
            // straight to bool, so a null or non-bool reply throws here instead of returning
            // false. The argument order (sipAddress, then proxy) is what the receiving side gets,
            // so keep it as it is.
            return (bool)SyncRequest(MethodInfo.GetCurrentMethod().Name, sipAddress, proxy);
        }

        /// <summary>
        /// Indica si el Device puede hacer un Help de Supervisor
        /// </summary>
        public bool CanDoSupervisorHelp()
        {
            // As in CanDoDial, the method name is taken by reflection and becomes the remote
            // operation name, so this method must keep the name CanDoSupervisorHelp. A null or
            // non-bool reply makes the unboxing cast throw.
            return (bool)SyncRequest(MethodInfo.GetCurrentMethod().Name, sipAddress, proxy);
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="parameters">Parámetros</param>
        public void Dial(RemoteCallBackHandler cb,
                         object state,
                         int externalFromContextID,
                         int externalToContextID,
                         string toAddress,
                         DialParameters parameters)
        {
            // Every Dial overload ends up here, and this is the only Dial call that reaches the
            // remote service. The remote name is taken from this method's name, "Dial". The
            // argument order is sipAddress, toAddress, proxy, callback, state, the two context
            // ids, then the bundled parameters. It differs from the order used by CanDoDial and
            // SupervisorHelp, so it must not be aligned with them by reordering. The request is
            // asynchronous: the method returns without a result, and progress is reported only
            // through cb with state passed back.
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, sipAddress, toAddress, proxy, cb, state, externalFromContextID, 
                         externalToContextID, parameters);
            
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="chargingNumber">Número de tarificación</param>
        /// <param name="anonymousCall">Llamada anónima</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        /// <param name="sessionType">Tipo de sesión requerido para la llamada</param>
        /// <param name="internalAnswerTimeout">Espera máxima de respuesta desde que recibe el estado arranca</param>
        /// <param name="remoteAnswerTimeout">Espera máxima de respuesta desde fuera hasta que recibe el estado arranca</param>
        /// <param name="detectVoiceMail">Indica si debe detectar correo de voz</param>
        /// <param name="voiceMailRegularExpression">Expresión regular que indica que detecta correo de voz</param>
        /// <param name="forwardReasons">Motivos del desvío</param>
        /// <param name="record">Indica si se debe realizar la grabación</param>
        /// <param name="showAutomaticRecording">Indica si se debe mostrar que graba o no</param>
        public void Dial(RemoteCallBackHandler cb,
                         object state,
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
                         bool? showAutomaticRecording)
        {
            // This overload has no disconnectOnRecordingFail and no service, so it forwards null
            // for both to the 22-argument overload. The casts give each null its intended type and
            // make clear which slot it fills: the null before showAutomaticRecording is
            // disconnectOnRecordingFail.
            Dial(cb, state, externalFromContextID, externalToContextID,
                 sipData, outgoingAddress, chargingNumber, anonymousCall,
                 audioPrefix, videoPrefix, toAddress, requestedMediaType,
                 sessionType, internalAnswerTimeout, remoteAnswerTimeout,
                 detectVoiceMail, voiceMailRegularExpression,
                 forwardReasons, record, (bool?)null, showAutomaticRecording, 
                 (IService)null);
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="chargingNumber">Número de tarificación</param>
        /// <param name="anonymousCall">Llamada anónima</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        /// <param name="sessionType">Tipo de sesión requerido para la llamada</param>
        /// <param name="internalAnswerTimeout">Espera máxima de respuesta desde que recibe el estado arranca</param>
        /// <param name="remoteAnswerTimeout">Espera máxima de respuesta desde fuera hasta que recibe el estado arranca</param>
        /// <param name="detectVoiceMail">Indica si debe detectar correo de voz</param>
        /// <param name="voiceMailRegularExpression">Expresión regular que indica que detecta correo de voz</param>
        /// <param name="forwardReasons">Motivos del desvío</param>
        /// <param name="record">Indica si se debe realizar la grabación</param>
        /// <param name="showAutomaticRecording">Indica si se debe mostrar que graba o no</param>
        /// <param name="service">Servicio</param>
        public void Dial(RemoteCallBackHandler cb,
                         object state,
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
                         IService service)
        {
            // This is the same as the overload without a service, but it forwards the caller's
            // service. disconnectOnRecordingFail is still passed as null, meaning "not specified",
            // not false.
            Dial(cb, state, externalFromContextID, externalToContextID,
                 sipData, outgoingAddress, chargingNumber, anonymousCall,
                 audioPrefix, videoPrefix, toAddress, requestedMediaType,
                 sessionType, internalAnswerTimeout, remoteAnswerTimeout,
                 detectVoiceMail, voiceMailRegularExpression,
                 forwardReasons, record, (bool?)null, showAutomaticRecording, 
                 service);
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="chargingNumber">Número de tarificación</param>
        /// <param name="anonymousCall">Llamada anónima</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        /// <param name="sessionType">Tipo de sesión requerido para la llamada</param>
        /// <param name="internalAnswerTimeout">Espera máxima de respuesta desde que recibe el estado arranca</param>
        /// <param name="remoteAnswerTimeout">Espera máxima de respuesta desde fuera hasta que recibe el estado arranca</param>
        /// <param name="detectVoiceMail">Indica si debe detectar correo de voz</param>
        /// <param name="voiceMailRegularExpression">Expresión regular que indica que detecta correo de voz</param>
        /// <param name="forwardReasons">Motivos del desvío</param>
        /// <param name="record">Indica si se debe realizar la grabación</param>
        /// <param name="disconnectOnRecordingFail">Indica si se debe desconectar si falla la grabación</param>
        /// <param name="showAutomaticRecording">Indica si se debe mostrar que graba o no</param>
        public void Dial(RemoteCallBackHandler cb, 
                         object state,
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
                         bool? showAutomaticRecording)
        {
            // This forwards the caller's disconnectOnRecordingFail with no service. The trailing
            // (IService)null fills the last parameter of the 22-argument overload.
            Dial(cb, state, externalFromContextID, externalToContextID,
                 sipData, outgoingAddress, chargingNumber, anonymousCall,
                 audioPrefix, videoPrefix, toAddress, requestedMediaType,
                 sessionType, internalAnswerTimeout, remoteAnswerTimeout,
                 detectVoiceMail, voiceMailRegularExpression,
                 forwardReasons, record, disconnectOnRecordingFail, showAutomaticRecording, 
                 (IService)null);
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="chargingNumber">Número de tarificación</param>
        /// <param name="anonymousCall">Llamada anónima</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        /// <param name="sessionType">Tipo de sesión requerido para la llamada</param>
        /// <param name="internalAnswerTimeout">Espera máxima de respuesta desde que recibe el estado arranca</param>
        /// <param name="remoteAnswerTimeout">Espera máxima de respuesta desde fuera hasta que recibe el estado arranca</param>
        /// <param name="detectVoiceMail">Indica si debe detectar correo de voz</param>
        /// <param name="voiceMailRegularExpression">Expresión regular que indica que detecta correo de voz</param>
        /// <param name="forwardReasons">Motivos del desvío</param>
        /// <param name="record">Indica si se debe realizar la grabación</param>
        /// <param name="disconnectOnRecordingFail">Indica si se debe desconectar si falla la grabación</param>
        /// <param name="showAutomaticRecording">Indica si se debe mostrar que graba o no</param>
        /// <param name="service">Servicio</param>
        public void Dial(RemoteCallBackHandler cb,
                         object state,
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
                         IService service)
        {
            // This is the only overload that builds a DialParameters, and every long Dial overload
            // funnels into it. Each option passed in is copied into the parameter set one-to-one
            // with no defaulting or validation, so nulls reach the remote side unchanged.
            // toAddress is kept out of the set and passed separately to the final Dial.
            DialParameters parameters = new DialParameters();

            parameters.SIPData = sipData;
            parameters.OutgoingAddress = outgoingAddress;
            parameters.ChargingNumber = chargingNumber;
            parameters.AnonymousCall = anonymousCall;
            parameters.AudioPrefix = audioPrefix;
            parameters.VideoPrefix = videoPrefix;
            parameters.RequestedMediaType = requestedMediaType;
            parameters.SessionType = sessionType;
            parameters.InternalAnswerTimeout = internalAnswerTimeout;
            parameters.RemoteAnswerTimeout = remoteAnswerTimeout;
            parameters.DetectVoiceMail = detectVoiceMail;
            parameters.VoiceMailRegularExpression = voiceMailRegularExpression;
            // An ArrayList is converted to a typed array so the parameter set carries
            // IForwardReason[]. A null list stays null, and an empty list becomes an empty array,
            // so the receiver can tell "not given" from "none". Any element that does not
            // implement IForwardReason makes ToArray throw InvalidCastException before any request
            // is sent.
            parameters.ForwardReasons = forwardReasons != null ? (IForwardReason[])forwardReasons.ToArray(typeof(IForwardReason)) : null;
            parameters.Record = record;
            parameters.DisconnectOnRecordingFail = disconnectOnRecordingFail;
            parameters.ShowAutomaticRecording = showAutomaticRecording;
            parameters.Service = service;

            // The six-argument Dial takes the bundled form, so the long overloads differ only in
            // how they fill DialParameters.
            Dial(cb, state, externalFromContextID, externalToContextID, toAddress, parameters);
        }

        /// <summary>
        /// Realiza una llamada
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="externalToContextID">Id del contexto de la llamada del que recibe la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="toAddress">Dirección a la que llamar</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        /// <param name="sessionType">Tipo de sesión requerido para la llamada</param>
        /// <param name="internalAnswerTimeout">Espera máxima de respuesta desde que recibe el estado arranca</param>
        /// <param name="remoteAnswerTimeout">Espera máxima de respuesta desde fuera hasta que recibe el estado arranca</param>
        /// <param name="detectVoiceMail">Indica si debe detectar correo de voz</param>
        /// <param name="voiceMailRegularExpression">Expresión regular que indica que detecta correo de voz</param>
        /// <param name="forwardReasons">Motivos del desvío</param>
        /// <param name="record">Indica si se debe realizar la grabación</param>
        /// <param name="showAutomaticRecording">Indica si se debe mostrar que graba o no</param>
        public void Dial(RemoteCallBackHandler cb,
                         object state,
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
                         bool showAutomaticRecording)
        {
            // This overload fills in the options it does not take. The charging number becomes
            // null and the anonymous-call flag becomes false, not null, so the call is explicitly
            // non-anonymous instead of left unspecified. The plain bool flags are lifted to bool?,
            // so record and showAutomaticRecording always arrive with a value. The 20 arguments
            // select the overload without disconnectOnRecordingFail, and that overload then adds
            // null for it and a null service.
            Dial(cb, state, externalFromContextID, externalToContextID,
                 sipData, outgoingAddress, (string)null, (bool?)false,
                 audioPrefix, videoPrefix, toAddress, requestedMediaType,
                 sessionType, internalAnswerTimeout, remoteAnswerTimeout,
                 detectVoiceMail, voiceMailRegularExpression,
                 forwardReasons, (bool?)record, (bool?)showAutomaticRecording);
        }

        /// <summary>
        /// Realiza un Supervisor Help
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="chargingNumber">Número de tarificación</param>
        /// <param name="anonymousCall">Llamada anónima</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="helpTo">Llamadas con las que se pretende hacer el canal de voz</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        public void SupervisorHelp(RemoteCallBackHandler cb,
                                   object state,
                                   int externalFromContextID,
                                   string sipData,
                                   string outgoingAddress,
                                   string chargingNumber,
                                   bool anonymousCall,
                                   string audioPrefix,
                                   string videoPrefix,
                                   ArrayList helpTo,
                                   InteractionMediaType requestedMediaType)
        {
            // The remote name comes by reflection from "SupervisorHelp", so the method name must
            // not change. Unlike Dial, the options are not bundled and go as separate arguments in
            // this exact order. helpTo is passed as the ArrayList itself without typed conversion,
            // so its contents are whatever the caller put in. anonymousCall is a plain bool here,
            // so it is never "unspecified".
            AsyncRequest(MethodInfo.GetCurrentMethod().Name, sipAddress, proxy, cb, state,externalFromContextID,
                         sipData, outgoingAddress, chargingNumber, anonymousCall, audioPrefix, videoPrefix,
                         helpTo, requestedMediaType);
            
           
        }

        /// <summary>
        /// Realiza un Supervisor Help
        /// </summary>
        /// <param name="cb">Callback al que llamar cuando cambie de estado la conexión</param>
        /// <param name="state">Estado del Callback</param>
        /// <param name="externalFromContextID">Id del contexto de la llamada del que realiza la llamada</param>
        /// <param name="sipData">SIPData de la ruta</param>
        /// <param name="outgoingAddress">Dirección de salida de la red conocida por el servidor</param>
        /// <param name="audioPrefix">Prefijo necesario para la llamada de audio</param>
        /// <param name="videoPrefix">Prefijo necesario para la llamada de vídeo</param>
        /// <param name="helpTo">Llamadas con las que se pretende hacer el canal de voz</param>
        /// <param name="requestedMediaType">Tipo de media requerido para la llamada</param>
        public void SupervisorHelp(RemoteCallBackHandler cb,
                                   object state,
                                   int externalFromContextID,
                                   string sipData,
                                   string outgoingAddress,
                                   string audioPrefix,
                                   string videoPrefix,
                                   ArrayList helpTo,
                                   InteractionMediaType requestedMediaType)
        {
            // This overload forwards null as the charging number and false as anonymous, matching
            // the defaults used by the shorter Dial overload.
            SupervisorHelp(cb, state, externalFromContextID, sipData, outgoingAddress, null, false, audioPrefix, 
                           videoPrefix, helpTo, requestedMediaType);
        }

        #endregion
        #region ISerializable

        /// <summary>
        /// Serializer
        /// </summary>
        /// <param name="info">Info</param>
        /// <param name="context">Context</param>
        void ISerializable.GetObjectData(SerializationInfo info,
                                         StreamingContext context)
        {
            // Base data is written first so the base deserializing constructor finds its own
            // entries. The base call comes first in the deserializing constructor as well.
            base.GetObjectData(info, context);
            // The key "sipAddress" must match the one read in the deserializing constructor. A
            // null address is stored as null and read back as null.
            info.AddValue("sipAddress", sipAddress);
        }
        #endregion
        #region Protected

        /// <summary>
        /// Dirección SIP del device
        /// </summary>
        protected string sipAddress;
        #endregion
    }
}
