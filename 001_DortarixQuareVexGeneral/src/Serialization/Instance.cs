/*
 * Holds the settings of one named instance: a name, five database connection strings, reporting,
 * startup and NAT flags, and an IP version, all read-only once built. Connection strings arrive
 * encrypted and are decrypted by AESHelper in every constructor, so they are held as plain text.
 * GetObjectData encrypts them again when the object is serialized. The deserialization constructor
 * reads entries by name, so missing or extra entries are tolerated. GetObjectData also writes
 * fixed placeholder values for analysis-service settings that no property here exposes.
 */
using System;
using System.Data.SqlClient;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization
{
	/// <summary>
	/// Summary description for Instance.
	/// </summary>
	[Serializable]
	public class Instance : IInstance, ISerializable
	{
		#region Initialization
		/// <summary>
		/// Every connection argument must be encrypted, because each one is passed through
		/// AESHelper.DecryptConnectionString; runtimeConnection stays null here and is set only by
		/// the overload below.
		/// </summary>
		public Instance(string name,
			string provConnection, string logConnection, string reportConnection, string historicalReportConnection,
			bool useHistoricalReporting, bool upgradeHistoricalReporting, bool autoStartup, bool nat,
			Dortarix.Tools.IPVersion ipVersion)
		{
			// Both "Main" and "MAIN" are stored as "main"; a null name throws
			// NullReferenceException here.
			this.name = name.ToLower();
			this.provisioningConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(provConnection);
			this.loggingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(logConnection);
			this.reportingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(reportConnection);
			this.historicalReportingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(historicalReportConnection);
			this.useHistoricalReporting = useHistoricalReporting;
			this.upgradeHistoricalReporting = upgradeHistoricalReporting;
			this.autoStartup = autoStartup;
			this.nat = nat;
			this.ipVersion = ipVersion;
		}

		/// <summary>
		/// Runs the ten-argument constructor first and then adds the runtime connection, which must
		/// also be encrypted.
		/// </summary>
		public Instance(string name,
			string provConnection, string logConnection, string reportConnection, string historicalReportConnection,
			bool useHistoricalReporting, bool upgradeHistoricalReporting, bool autoStartup, bool nat,
			Dortarix.Tools.IPVersion ipVersion, string runtimeConnection)
			: this(name, provConnection, logConnection, reportConnection, historicalReportConnection,
			useHistoricalReporting, upgradeHistoricalReporting, autoStartup, nat, ipVersion)
		{
			this.runtimeConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(runtimeConnection);
		}

		/// <summary>
		/// The formatter calls this to rebuild an object from the entries GetObjectData wrote; the
		/// name is taken as stored and is not lower-cased again.
		/// </summary>
		protected Instance(SerializationInfo info, StreamingContext context)
		{
			// Walking the entries, rather than calling GetValue for each name, means a missing
			// entry leaves its field at its default instead of throwing. Unknown entries, such as
			// the analysis-service placeholders, are skipped.
			SerializationInfoEnumerator siEnum = info.GetEnumerator();
			while(siEnum.MoveNext())
			{
				SerializationEntry entry = siEnum.Current;
				switch(entry.Name)
				{
					case "name":
						this.name = (string)entry.Value;
						break;
					case "provisioningConnection":
						this.provisioningConnection = (string)entry.Value;
						break;
					case "loggingConnection":
						this.loggingConnection = (string)entry.Value;
						break;
					case "reportingConnection":
						this.reportingConnection = (string)entry.Value;
						break;
					case "historicalReportingConnection":
						this.historicalReportingConnection = (string)entry.Value;
						break;
					case "useHistoricalReporting":
						this.useHistoricalReporting = (bool)entry.Value;
						break;
					case "upgradeHistoricalReporting":
						this.upgradeHistoricalReporting = (bool)entry.Value;
						break;
					case "autoStartup":
						this.autoStartup = (bool)entry.Value;
						break;
					case "nat":
						this.nat = (bool)entry.Value;
						break;
					case "ipVersion":
						this.ipVersion = (Dortarix.Tools.IPVersion)entry.Value;
						break;
					case "runtimeConnection":
						this.runtimeConnection = (string)entry.Value;
						break;
				}
			}

			// The stored strings are encrypted, so they are decrypted only after the loop has read
			// them, giving the same plain form the public constructors produce.
			provisioningConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(provisioningConnection);
			loggingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(loggingConnection);
			reportingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(reportingConnection);
			historicalReportingConnection = Dortarix.Tools.AESHelper.DecryptConnectionString(historicalReportingConnection);

			// GetObjectData writes null for an empty runtime connection, and data without the
			// entry leaves it null, so decryption runs only when text was read; an empty string
			// comes back as null.
			runtimeConnection = String.IsNullOrEmpty(runtimeConnection) ? null : Dortarix.Tools.AESHelper.DecryptConnectionString(runtimeConnection);
		}
		#endregion

		#region Properties
		public string Name
		{
			get { return name; }
		}

		public string RuntimeConnection
		{
			get { return runtimeConnection; }
		}

		public string ProvisioningConnection
		{
			get { return provisioningConnection; }
		}

		public string LoggingConnection
		{
			get { return loggingConnection; }
		}

		public string ReportingConnection
		{
			get { return reportingConnection; }
		}

		public string HistoricalReportingConnection
		{
			get { return historicalReportingConnection; }
		}

		public bool UseHistoricalReporting
		{
			get { return useHistoricalReporting; }
		}

		public bool UpgradeHistoricalReporting
		{
			get { return upgradeHistoricalReporting; }
		}

		public bool AutoStartup
		{
			get { return autoStartup; }
		}

		public bool NAT
		{
			get { return nat; }
		}

		public Dortarix.Tools.IPVersion IPVersion
		{
			get { return ipVersion; }
		}

		/// <summary>
		/// Obsolete with the error flag set, so any compiled reference fails to build, and calling
		/// it at run time throws NotSupportedException. The same holds for the five analysis
		/// properties below.
		/// </summary>
		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public bool UseAnalysisServices
		{
			get { throw new NotSupportedException(); }
			private set { throw new NotSupportedException(); }
		}
		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public string AnalysisServicesConnection
		{
			get { throw new NotSupportedException(); }
			private set { throw new NotSupportedException(); }
		}

		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public string AnalysisPumpUrl
		{
			get { throw new NotSupportedException(); }
		}
		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public string AnalysisServicesUsername
		{
			get { throw new NotSupportedException(); }
			private set { throw new NotSupportedException(); }
		}
		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public string AnalysisServicesPassword
		{
			get { throw new NotSupportedException(); }
			private set { throw new NotSupportedException(); }
		}
		[Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
		public string AnalysisServicesDomain
		{
			get { throw new NotSupportedException(); }
			private set { throw new NotSupportedException(); }
		}

		#endregion
		#region ISerializable members
		/// <summary>
		/// Virtual so InstanceEx can append its own entries after these; SetType records the
		/// runtime type, so a subclass is rebuilt through its own deserialization constructor.
		/// </summary>
		public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.SetType(this.GetType());
			info.AddValue("name", this.name);
			// Each connection string is encrypted for storage, and a null or empty one is written
			// as a null entry.
			info.AddValue("provisioningConnection", String.IsNullOrEmpty(provisioningConnection) ? null : 
				Dortarix.Tools.AESHelper.EncryptString(provisioningConnection));
			info.AddValue("loggingConnection", String.IsNullOrEmpty(loggingConnection) ? null :
				Dortarix.Tools.AESHelper.EncryptString(loggingConnection));
			info.AddValue("reportingConnection", String.IsNullOrEmpty(reportingConnection) ? null :
				Dortarix.Tools.AESHelper.EncryptString(reportingConnection));
			info.AddValue("historicalReportingConnection", String.IsNullOrEmpty(historicalReportingConnection) ? null :
				Dortarix.Tools.AESHelper.EncryptString(historicalReportingConnection));
			info.AddValue("useHistoricalReporting", this.useHistoricalReporting);
			info.AddValue("upgradeHistoricalReporting", this.upgradeHistoricalReporting);
			info.AddValue("autoStartup", this.autoStartup);
			info.AddValue("nat", this.nat);
			info.AddValue("ipVersion", this.ipVersion);
			info.AddValue("runtimeConnection", String.IsNullOrEmpty(runtimeConnection) ? null :
				Dortarix.Tools.AESHelper.EncryptString(runtimeConnection));

			//Empty, for "old" version compatibility
			info.AddValue("useAnalysisServices", false);
			info.AddValue("analysisServicesConnection", String.Empty);
			info.AddValue("analysisServicesUsername", String.Empty);
			info.AddValue("analysisServicesPassword", String.Empty);
			info.AddValue("analysisServicesDomain", String.Empty);
			info.AddValue("analysisPumpUrl", String.Empty);
		}
		#endregion
		#region Overrides
		/// <summary>
		/// Returns the lower-cased name; an instance created as "Main" prints as "main".
		/// </summary>
		public override string ToString()
		{
			return this.name;
		}
		#endregion
		#region Data members
		protected string name;
		
		/// <summary>
		/// Data lacking this entry can still be read; the custom constructor above already copes
		/// with its absence by enumerating entries.
		/// </summary>
		[OptionalField]
		protected string runtimeConnection;
		
		protected string provisioningConnection;
		
		protected string loggingConnection;
		
		protected string reportingConnection;
		
		protected string historicalReportingConnection;
		
		protected bool useHistoricalReporting;
		
		protected bool upgradeHistoricalReporting;
		
		protected bool autoStartup;
		
		protected bool nat;
		
		protected Dortarix.Tools.IPVersion ipVersion;
		
		protected string analysisPumpUrl;

		#endregion
	}
}
