/*
 * Configuration of one instance: name; connection strings for runtime, provisioning, logging,
 * reporting and historical reporting; historical-reporting flags; auto-start; NAT; and IP version.
 * IInstanceEx adds the instance state with a state date, and the URL and credentials of the
 * reporting services.
 */
using System;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
	public interface IInstance
	{
		string Name { get; }
		string RuntimeConnection { get; }
		string ProvisioningConnection { get; }
        string LoggingConnection { get; }
        string ReportingConnection { get; }
        string HistoricalReportingConnection { get; }
        bool UseHistoricalReporting { get; }
        bool UpgradeHistoricalReporting { get; }
        /// <summary>
        /// Obsolete with error set to true: any code that reads these six members fails to compile,
        /// yet implementers must still supply them.
        /// </summary>
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.",true)]
        bool UseAnalysisServices { get; }
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.",true)]
        string AnalysisServicesConnection { get; }
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
        string AnalysisPumpUrl { get; }
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
        string AnalysisServicesUsername { get; }
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
        string AnalysisServicesPassword { get; }
        [Obsolete("Analysis Service Information is now associated with DataWarehouse instead of Instance.", true)]
        string AnalysisServicesDomain { get; }
		bool AutoStartup { get; }
		bool NAT{ get; }
        IPVersion IPVersion { get; }
	}

    public interface IInstanceEx : IInstance
    {   
        InstanceState InstanceState { get; }
        DateTime InstanceStateDate { get; }
        string ReportingServicesURL { get; }
        string ReportingServicesUsername { get; }
        string ReportingServicesPassword { get; }
        string ReportingServicesDomain { get; }
    }
}
