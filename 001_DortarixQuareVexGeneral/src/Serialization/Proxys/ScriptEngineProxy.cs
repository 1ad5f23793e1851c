using System;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.Tools;
using System.Net;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with the remote <c>ScriptEngine</c> class running on the OneSystem component.
	/// </summary>
	[Serializable]
	public class ScriptEngineProxy : Proxy<IScriptEngine>, IScriptEngine
	{
		/// <summary>
		/// Proxy constructor.
		/// </summary>
		public ScriptEngineProxy()
			: base(-1, 2005) { }

		/// <summary>
		/// Local component Proxy constructor.
		/// </summary>
		public ScriptEngineProxy(IPEndPoint componentEndPoint)
			: base(-1, 2005, componentEndPoint) { }

		/// <summary>
		/// Object constructor used to deserialize the object.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public ScriptEngineProxy(SerializationInfo info, StreamingContext context) : base(info, context) { }

		/// <summary>
		/// Call <c>ScriptEngine.RunScript(ScriptContext,IService,ScriptType)</c> method.
		/// </summary>
		/// <param name="scriptContext">The callback context.</param>
		/// <param name="service">The service.</param>
		/// <param name="type">The script type.</param>
		public void RunScript(IScriptContext scriptContext, IService service, ScriptType type) { AsyncRequest(MethodBase.GetCurrentMethod().Name, scriptContext, service, type); }

        /// <summary>
        /// Call <c>ScriptEngine.RunScript(ScriptContext,IService,ScriptType)</c> method.
        /// </summary>
        /// <param name="scriptContext">The callback context.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="state">The state.</param>
        /// <param name="service">The service.</param>
        /// <param name="type">The script type.</param>
        public void RunScript(AsyncCallback callback, object state, IScriptContext scriptContext, IService service, ScriptType type)
        {
            // Unlike the other RunScript overloads, this one passes the caller's callback and
            // state, and sets canSendToOther to true explicitly rather than through the default
            // path.
            AsyncRequest<IScriptEngine>(callback, state, true, MethodBase.GetCurrentMethod().Name, scriptContext, service, type);
        }

		/// <summary>
		/// Call <c>ScriptEngine.RunScript(ScriptContext,IService,ScriptType,string,string)</c> method.
		/// </summary>
		/// <param name="scriptContext">The callback context.</param>
		/// <param name="service">The service.</param>
		/// <param name="type">The script type.</param>
		/// <param name="scriptFile">Script file to run.</param>
		/// <param name="scriptConfig">Script file config.</param>
		public void RunScript(IScriptContext scriptContext, IService service, ScriptType type, string scriptFile, string scriptConfig) { AsyncRequest(MethodBase.GetCurrentMethod().Name, scriptContext, service, type, scriptFile, scriptConfig); }

		/// <summary>
		/// Call <c>ScriptEngine.RunScript(ScriptContext,IService,ScriptType,string,string,string)</c> method.
		/// </summary>
		/// <param name="scriptContext">The callback context.</param>
		/// <param name="service">The service.</param>
		/// <param name="type">The script type.</param>
		/// <param name="scriptFile">Script file to run.</param>
		/// <param name="scriptConfig">Script file config.</param>
		/// <param name="calendarName">Calendar name.</param>
		public void RunScript(IScriptContext scriptContext, IService service, ScriptType type, string scriptFile, string scriptConfig, string calendarName) { AsyncRequest(MethodBase.GetCurrentMethod().Name, scriptContext, service, type, scriptFile, scriptConfig, calendarName); }

		/// <summary>
		/// Gets the services' calendar configuration.
		/// </summary>
		/// <returns>An <c>object</c> contaning the services calendar configuration.</returns>
		public object GetServicesCalendarConfiguration() { return SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptEngine.Stop(int)</c> method.
		/// </summary>
		/// <param name="scriptID">The ID of the script to stop.</param>
		public void Stop(int scriptID) { AsyncRequest(MethodBase.GetCurrentMethod().Name, scriptID); }

		#region INotifierEventHandlers Members

		/// <summary>
		/// Call <c>ScriptEngine.OnScriptChanged(object, NotifierServiceEventArgs)</c> method.
		/// Occurs when the configuration or content of a script is changed.
		/// </summary>
		public void OnScriptChanged(Object source, NotifierServiceEventArgs e) { AsyncRequest(MethodBase.GetCurrentMethod().Name, source, e); }

		/// <summary>
		/// Call <c>ScriptEngine.OnServiceStateChanged(object, NotifierServiceEventArgs)</c> method.
		/// </summary>
		public void OnServiceStateChanged(object source, NotifierServiceEventArgs e) { AsyncRequest(MethodBase.GetCurrentMethod().Name, source, e); }

		/// <summary>
		/// Call <c>ScriptEngine.OnDaySetChanged(object, NotifierServiceEventArgs)</c> method.
		/// </summary>
		public void OnDaySetChanged(Object SourceOfEvent, NotifierServiceEventArgs e) { AsyncRequest(MethodBase.GetCurrentMethod().Name, SourceOfEvent, e); }

		/// <summary>
		/// Call <c>ScriptEngine.OnInstanceBooted(object, NotifierServiceEventArgs)</c> method.
		/// </summary>
		public void OnInstanceBooted(object source, NotifierServiceEventArgs e) { AsyncRequest(MethodBase.GetCurrentMethod().Name, source, e); }

		/// <summary>
		/// Call <c>ScriptEngine.OnAnyNotification(object, NotifierServiceEventArgs)</c> method.
		/// </summary>
		public void OnAnyNotification(Object source, NotifierServiceEventArgs e) { AsyncRequest(MethodBase.GetCurrentMethod().Name, source, e); }

		#endregion

		/// <summary>
		/// Used when the <c>Proxy</c> is serialized. Do not call manually.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Writes "ID", "CID" and "CEP". The public deserialization constructor passes them
			// straight to the base.
			base.GetObjectData(info, context);
			// Makes the serialized type the runtime type, so a ScriptEngineProxy is rebuilt as
			// itself.
			info.SetType(GetType());
		}
	}
}
