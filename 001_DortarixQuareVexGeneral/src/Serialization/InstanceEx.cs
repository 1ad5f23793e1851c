/*
 * Extends Instance with reporting-services settings and an instance state with its date,
 * serialized after the base entries. The base class encrypts and decrypts the connection strings,
 * but the reporting-services values here, the password included, pass through construction and
 * serialization unchanged.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for InstanceEx.
	/// </summary>
	[Serializable]
	public class InstanceEx : Instance, IInstanceEx
	{
		#region Constructors
		/// <summary>
		/// Hands the connection and flag arguments to the base constructor, which decrypts the
		/// connection strings; the reporting-services arguments are stored as given.
		/// </summary>
		public InstanceEx(string name,
			string provisioningConnection, string loggingConnection, string reportingConnection, string historicalReportingConnection,
			bool useHistoricalReporting, bool upgradeHistoricalReporting, bool autoStartup, bool nat,
			Dortarix.Tools.IPVersion ipVersion,
			string reportingServicesURL, string reportingServicesUsername, string reportingServicesPassword,
			string reportingServicesDomain, InstanceState instanceState, DateTime instanceStateDate)
			: base(name,
			provisioningConnection, loggingConnection, reportingConnection, historicalReportingConnection,
			useHistoricalReporting, upgradeHistoricalReporting, autoStartup, nat,
			ipVersion)
		{
			this.reportingServicesURL = reportingServicesURL;
			this.reportingServicesUsername = reportingServicesUsername;
			this.reportingServicesPassword = reportingServicesPassword;
			this.reportingServicesDomain = reportingServicesDomain;
			this.instanceState = instanceState;
			this.instanceStateDate = instanceStateDate;
		}

		/// <summary>
		/// Chains to the constructor above, which uses the base overload without a runtime
		/// connection, and then sets runtimeConnection itself; the argument must be encrypted.
		/// </summary>
		public InstanceEx(string name,
			string provisioningConnection, string loggingConnection, string reportingConnection, string historicalReportingConnection,
			bool useHistoricalReporting, bool upgradeHistoricalReporting, bool autoStartup, bool nat,
			Dortarix.Tools.IPVersion ipVersion,
			string reportingServicesURL, string reportingServicesUsername, string reportingServicesPassword,
			string reportingServicesDomain, InstanceState instanceState, DateTime instanceStateDate,
			string runtimeConnection)
			: this(name,
			provisioningConnection, loggingConnection, reportingConnection, historicalReportingConnection,
			useHistoricalReporting, upgradeHistoricalReporting, autoStartup, nat,
			ipVersion,
			reportingServicesURL, reportingServicesUsername, reportingServicesPassword,
			reportingServicesDomain, instanceState, instanceStateDate)
		{
			this.runtimeConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(runtimeConnection);
		}

		/// <summary>
		/// The base constructor consumes the base entries first. The named reads that follow throw
		/// SerializationException if an entry is absent, so data lacking any of these six entries
		/// cannot be read back.
		/// </summary>
		protected InstanceEx(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			this.instanceState = (InstanceState)info.GetValue("instanceState", typeof(InstanceState));
			this.instanceStateDate = info.GetDateTime("instanceStateDate");
			this.reportingServicesURL = info.GetString("reportingServicesURL");
			this.reportingServicesUsername = info.GetString("reportingServicesUsername");
			this.reportingServicesPassword = info.GetString("reportingServicesPassword");
			this.reportingServicesDomain = info.GetString("reportingServicesDomain");
		}
		#endregion

		#region Properties
		public InstanceState InstanceState
		{
			get { return instanceState; }
		}

		public DateTime InstanceStateDate
		{
			get { return instanceStateDate; }
		}

		public string ReportingServicesURL
		{
			get { return reportingServicesURL; }
		}

		public string ReportingServicesUsername
		{
			get { return reportingServicesUsername; }
		}

		public string ReportingServicesPassword
		{
			get { return reportingServicesPassword; }
		}

		public string ReportingServicesDomain
		{
			get { return reportingServicesDomain; }
		}
		#endregion
		#region GetObjectData override
		/// <summary>
		/// Base entries, including the type set by SetType, are written first; these six names must
		/// match the reads in the deserialization constructor.
		/// </summary>
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData (info, context);
			// The explicit type stores the value as InstanceState, matching the typed GetValue
			// call used when reading.
			info.AddValue("instanceState", this.instanceState, typeof(InstanceState));
			info.AddValue("instanceStateDate", this.instanceStateDate);
			info.AddValue("reportingServicesURL", this.reportingServicesURL);
			info.AddValue("reportingServicesUsername", this.reportingServicesUsername);
			info.AddValue("reportingServicesPassword", this.reportingServicesPassword);
			info.AddValue("reportingServicesDomain", this.reportingServicesDomain);
		}
		#endregion
		#region Overrides
		/// <summary>
		/// Gives the same lower-cased name as Instance.ToString.
		/// </summary>
		public override string ToString()
		{
			return this.name;
		}
		#endregion

		#region Data members
		protected InstanceState instanceState;
		
		protected DateTime instanceStateDate;
		
		protected string reportingServicesURL;
		
		protected string reportingServicesUsername;
		
		protected string reportingServicesPassword;
		
		protected string reportingServicesDomain;
		#endregion
	}
}
