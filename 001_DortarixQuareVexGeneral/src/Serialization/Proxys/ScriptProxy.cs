using System;
using System.Reflection;
using System.Runtime.Serialization;
using Dortarix.Tools;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
	/// <summary>
	/// Proxy using for communications with a remote <c>Script</c> instance.
	/// </summary>
	[Serializable]
	public class ScriptProxy : RemoteObjectProxy<IScript>, IScript
	{
		/// <summary>
		/// Creates an instance of a remote object in an AppDomain running on a remote serialization process.
		/// Internal use only.
		/// </summary>
		/// <param name="url">A string that contains the connection ID and the remote object ID used to identify the remote AppDomain and the remote object in it.</param>		
		/// <returns>A reference to the method's return value.</returns>
		public static IScript CreateInstanceFromURL(string url)
		{
			// The url has the form "connectionID|remoteObjectID", for example "c1|o7". A null url
			// throws a NullReferenceException here.
			string[] urlTokens = url.Split('|');
			// The token before the first '|' identifies the remote AppDomain connection.
			string connectionID = urlTokens[0];
			// A url without '|' throws an IndexOutOfRangeException here. Tokens after the second
			// one are ignored.
			string remoteObjectID = urlTokens[1];
			// Both IDs go to the two-argument constructor, which joins them to address the remote
			// script instance.
			return new ScriptProxy(connectionID, remoteObjectID);
		}

		/// <summary>
		/// Proxy constructor.
		/// </summary>
		/// <param name="connectionID">The remote AppDomain ID that will be joined to the remote object ID to identify the remote object instance we want to talk to.</param>
		/// <param name="remoteObjectID">The remote <c>ScriptingDomain</c> object ID that will be used to identify the remote object instance we want to talk to.</param>
		public ScriptProxy(string connectionID, string remoteObjectID) : base(connectionID, remoteObjectID) { }

		/// <summary>
		/// Proxy constructor.
		/// </summary>
		/// <param name="remoteObjectID">The <c>ScriptingDomain</c> object ID that will be used to identify the remote object instance we want to talk to.</param>
		public ScriptProxy(string remoteObjectID) : base(remoteObjectID) { }

		/// <summary>
		/// Object constructor used to deserialize the object.
		/// </summary>
		/// <param name="info">The serialization information.</param>
		/// <param name="context">The streaming context.</param>
		protected ScriptProxy(SerializationInfo info, StreamingContext context) : base(info, context) { }

		#region IScript Members

		/// <summary>
		/// Call <c>Run()</c> method.
		/// </summary>
		public void Run() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>Main()</c> method.
		/// </summary>
		public void Main() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>Stop()</c> method.
		/// </summary>
		public void Stop() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		/// <summary>
		/// Call <c>Stop(bool)</c> method.
		/// </summary>
		/// <param name="mustStopScript">When <c>true</c>, the script will be stopped as soon as possible.
		/// If <c>false</c>, the script can wait until all instances to complete, which may be hours or maybe days. Depends on the caller.</param>
		public void Stop(bool mustStopScript) { AsyncRequest(MethodBase.GetCurrentMethod().Name, mustStopScript); }

		/// <summary>
		/// Call <c>Clean()</c> method.
		/// </summary>
		public void Clean() { AsyncRequest(MethodBase.GetCurrentMethod().Name); }

		#endregion
	}
}
