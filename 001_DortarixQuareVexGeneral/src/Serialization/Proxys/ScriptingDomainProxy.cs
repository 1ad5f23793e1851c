using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with the remote <c>ScriptingDomain</c> class running on the RemotingServer component.
	/// </summary>
	[Serializable]
	public class ScriptingDomainProxy : RemoteObjectProxy<IScriptingDomain>, IScriptingDomain
	{
		/// <summary>
		/// Proxy constructor.
		/// </summary>
		/// <param name="remoteObjectID">The <c>ScriptingDomain</c> instance ID that will be used to identify the remote object instance we want to talk to.</param>
		public ScriptingDomainProxy(string remoteObjectID) : base(remoteObjectID) { }

		/// <summary>
		/// Object constructor used to deserialize the object.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected ScriptingDomainProxy(SerializationInfo info, StreamingContext context) : base(info, context) { }

		#region IScriptingDomain Members

		/// <summary>
		/// Call <c>ScriptingDomain.UnLoad()</c> method.
		/// Unloads the script files from the Remoting Server's memory.
		/// </summary>
		public void UnLoad() { SyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.Dispose()</c> method.
		/// Frees the Scripting Domain's settings section.
		/// </summary>
		public void Dispose() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.LoadedAssemblies</c> property.
		/// Gets the loaded assemblies in the Remoting Server's memory.
		/// </summary>
		public Dictionary<string, string> LoadedAssemblies { get { return (Dictionary<string, string>)SyncRequest(MethodBase.GetCurrentMethod().Name); } }

		/// <summary>
		/// Call <c>ScriptingDomain.Init()</c> method.
		/// Initializes the Scripting Domain.
		/// </summary>
		public void Init() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.StateClean()</c> method.
		/// Clears the state of the Scripting Domain. Script files will be deleted and the list of loaded assemblies will be set to empty.
		/// </summary>
		public void StateClean() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.FileCacheFlush()</c> method.
		/// Clears the compiled code in the Remoting Server's ScriptsFiles directory, so a new compilation is neeeded.
		/// </summary>
		public void FileCacheFlush() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.XmlFileCacheFlush()</c> method.
		/// Clears the compiled code in the Remoting Server's ScriptsFiles directory, so a new compilation is neeeded.
		/// </summary>
		public void XmlFileCacheFlush() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.FileCacheRemove(string,bool)</c> method.
		/// Removes a php or legacy file from the file cache.
		/// </summary>
		public void FileCacheRemove(string fileName, bool recompile) { AsyncRequest(MethodBase.GetCurrentMethod().Name, fileName, recompile); }

		/// <summary>
		/// Call <c>ScriptingDomain.ServiceCacheFlush()</c> method.
		/// Clears the compiled code in the Remoting Server's ScriptsFiles directory, so a new compilation is neeeded.
		/// </summary>
		public void ServiceCacheFlush() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>ScriptingDomain.PreCompile(string)</c> method.
		/// Precompiles the methods in the given file.
		/// </summary>
		public void PreCompile(string onexmlfile) { AsyncRequest(MethodBase.GetCurrentMethod().Name, onexmlfile); }

		/// <summary>
		/// Call <c>ScriptingDomain.GetInstanceFor(string, object[])</c> method.
		/// Creates a new script instance of the <c>onexmlfile</c>. 
		/// </summary>
		public IScript GetInstanceFor(string onexmlfile, object[] arguments) { return (IScript)SyncRequest(MethodBase.GetCurrentMethod().Name, onexmlfile, arguments); }

		/// <summary>
		/// Call <c>ScriptingDomain.UpdateConfigurationParameters(Dictionary{string, string})</c> method.
		/// </summary>
		/// <param name="configurationParameters">The configuration parameters.</param>
		public void UpdateConfigurationParameters(Dictionary<string, string> configurationParameters) { AsyncRequest(MethodBase.GetCurrentMethod().Name, configurationParameters); }

		/// <summary>
		/// Call <c>ScriptingDomain.RefreshComponentLocation(IComponentLocationEventValue)</c> method.
		/// Refreshes the Remoting Server Component location, basically the network addresses of the machines in the domain which host a specific component. 
		/// propagated to those machines.
		/// </summary>
		public void RefreshComponentLocation(IComponentLocationEventValue eventValue) { SyncRequest(MethodBase.GetCurrentMethod().Name, eventValue); }

		#endregion

		/// <summary>
		/// Used when the <c>Proxy</c> is serialized. Do not call manually.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// The base writes the "ID", "CID" and "CEP" entries that the protected deserialization
			// constructor reads back, so it must run for the proxy to round-trip.
			base.GetObjectData(info, context);
			// Records this runtime type, so a ScriptingDomainProxy is rebuilt as itself through
			// its protected (SerializationInfo, StreamingContext) constructor.
			info.SetType(GetType());
		}
	}
}
