using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Threading;
using System.Net;

using Dortarix.Tools;
using Dortarix.Tools.DB;
using Dortarix.QuareVex.General;
using Microsoft.ApplicationBlocks.Data;


using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Storage.Location
{
	/// <summary>
	/// Storage location methods.
	/// </summary>
	public interface ILocationStorage
	{
		/// <summary>
		/// DBOneProxy connection.
		/// </summary>
		string DBOneProxyConnection { get;	}

		/// <summary>
		/// DBSystem service connection.
		/// </summary>
		string DBSystemConnection { get;	}

		/// <summary>
		/// DBRuntime service connection.
		/// </summary>
		string DBRuntimeConnection { get;	}

		/// <summary>
		/// The dc_insance column is obtained from DBSystem service.
		/// </summary>
		string Instance { get; }

		/// <summary>
		/// DBProvisioning service connection.
		/// </summary>
		string DBProvisioningConnection { get;	}

		/// <summary>
		/// DBLogging service connection.
		/// </summary>
		string DBLoggingConnection { get;	}

		/// <summary>
		/// DBReporting service connection.
		/// </summary>
		string DBReportingConnection { get;	}

		/// <summary>
		/// DBHistoricalReporting service connection.
		/// </summary>
		string DBHistoricalReportingConnection { get;	}

		/// <summary>
		/// Base service.
		/// </summary>
    IBaseService BaseService { get;	}

    /// <summary>
    /// Notifier service.
    /// </summary>
    INotifierService NotifierService { get; }

		/// <summary>
		/// Internal Notifier service.
		/// </summary>
		INotifierService	NotifierServiceInternal	{	get;	}

		/// <summary>
		/// Dictionary of all Notifier services.
		/// </summary>
		IDictionary<EntityType, INotifierService> NotifierServiceList {	get;	}

		/// <summary>
		/// ServerManager service.
		/// </summary>
		IServerManager	ServerManager { get;	}

		/// <summary>
		/// Statistics service.
		/// </summary>
    Dortarix.QuareVex.General.Statistics.IStatisticsService StatisticsService	{	get;	}

    /// <summary>
    /// Script engine service.
    /// </summary>
    IScriptEngine ScriptEngine {	get;	}

    /// <summary>
    /// Timer service.
    /// </summary>
    ITimerService TimerService { get; }

    /// <summary>
    /// Router service.
    /// </summary>
    IRouterService RouterService { get; }

    /// <summary>
    /// Social control.
    /// </summary>
    ISocialControl SocialConnector { get; }

    /// <summary>
    /// Returns the component identified by inComponentID.
    /// </summary>
    /// <param name="inComponentID">The component identifier.</param>
    /// <returns>The IComponent object.</returns>
    IComponent GetComponent(int inComponentID);

		/// <summary>
		/// Gets the private location of a component in the storage location. Takes into account
		/// the component version
		/// </summary>
		/// <param name="inComponentID">Component identifier.</param>
    /// <returns>The component location found.</returns>
		string[] GetComponentLocation(int inComponentID);

		/// <summary>
		/// Returns information for connects using a specific IPVersion.
		/// </summary>
		/// <param name="componentID">Component identifier.</param>
		/// <param name="version">IPVersion.</param>
    /// <returns>Information of connects using a specific IPVersion.</returns>
    System.Net.IPEndPoint[] GetComponentIPEndPoint(int componentID, IPVersion version);

		/// <summary>
		/// Gets the random physical host of a component in the storage location. Takes into account
		/// the component IP version and the first match in the DB.
		/// </summary>
		/// <param name="inComponentID">Component identifier.</param>
    /// <returns>The component location found.</returns>
		string GetComponentPhysicalHost(int inComponentID);

    /// <summary>
    /// Gets the random physical host of a component in the storage location. Takes into account
    /// the component IP version and the first match in the DB.
    /// </summary>
    /// <param name="componentID">Component identifier.</param>
    /// <param name="version">IP version.</param>
    /// <returns>The component location found.</returns>
    string GetComponentPhysicalHost(IComponent componentID, IPVersion version);

		/// <summary>
		/// Gets the private location of a component in the storage location. Takes into account
		/// the component version. It includes the SSL port.
		/// </summary>
		/// <param name="inComponentID">Component identifier.</param>
    /// <returns>The component location found.</returns>
    string GetComponentPhysicalHostComplete(int inComponentID);

    /// <summary>
    /// Gets the private location of a component in the storage location. Takes into account
    /// the component version. It includes the SSL port.
    /// </summary>
    /// <param name="inComponentID">Component identifier.</param>
    /// <param name="version">IP version preference.</param>
    /// <returns>The component location found.</returns>
    string GetComponentPhysicalHostComplete(int inComponentID, IPVersion version);

		/// <summary>
    /// Updates (inserts) a new component location in the system storage location structure.
    /// The component location and the DBSystem parameters are provided.
		/// </summary>
		/// <param name="inDbSystemConnection">DBSystem connection string.</param>
		/// <param name="inHostingDomain">Hosting domain.</param>
		/// <param name="data">The Hashtable with to be updated data.</param>
		void	UpdateSystemLocation(string inDbSystemConnection, string inHostingDomain, Hashtable data);

		/// <summary>
		/// Updates the component locations from the external dbSystem according to the given Instance.
		/// </summary>
		/// <param name="inInstance">Instance identifier.</param>
		/// <param name="componentLocation">The Hashtable to update.</param>
		void UpdateLocation(IInstance inInstance, Hashtable componentLocation);

		/// <summary>
		/// Updates the given component private location in the object data structure.
		/// </summary>
		/// <param name="inComponentID">Component identifier.</param>
		/// <param name="url">The URL to update.</param>
	  void UpdateComponentLocation(int inComponentID, string url);

	  /// <summary>
	  /// Clear private locations.
	  /// </summary>
	  void ClearComponentLocation();

	  /// <summary>
	  /// Indicates, it's this system is Nat enabled.
	  /// </summary>
	  bool NAT { get; }

	  /// <summary>
	  /// Indicates the system IP version.
	  /// </summary>
	  IPVersion SystemIPVersion { get; }

	  /// <summary>
	  /// Indicates the IP versions enables to connect.
	  /// </summary>
	  IPVersion AllowedIPVersions { get; }

    /// <summary>
    /// Dictionary of IVR IPs.
    /// </summary>
		Dictionary<EntityType, System.Net.IPEndPoint[]> Destinations { get; }

    /// <summary>
    /// Cadena global de configuración del sistema, con su metainfo
    /// </summary>
    ConfigurationParametersDS SystemConfigurationParameters { get; }

    /// <summary>
    /// Returns the QuareVex Communication Protocol for the cluster
    /// </summary>
    CommunicationProtocol QuareVexCommunicationProtocol { get; }
  }

  /// <summary>
  /// ILocationStorageReconfigurator for locations and messages
  /// </summary>
  /// <typeparam name="T">ILocationStorage</typeparam>
  public interface ILocationStorageReconfigurator<T> : IDisposable
    where T : ILocationStorage
  {
    /// <summary>
    /// An ILocationStorage instance to synchronize
    /// </summary>
    T LocationStorage { get; set; }

    /// <summary>
    /// Signal connection with peers in order to transfer reconfiguration
    /// </summary>
    bool TwoWayReconfiguration { get; }

    /// <summary>
    /// Name of the component
    /// </summary>
    string ComponentName { get; }

    /// <summary>
    /// Re-synchronize
    /// </summary>
    void Reconfigure(IComponentLocationEventValue eventValue);
  }

  /// <summary>
  /// ILocationStorageReconfiguratorPeriodic for locations and messages
  /// </summary>
  /// <typeparam name="T">ILocationStorage</typeparam>
  public interface ILocationStorageReconfiguratorPeriodic<T> : ILocationStorageReconfigurator<T>
    where T : ILocationStorage
  {
    /// <summary>
    /// Due time between timers changes
    /// </summary>
    int DueTime { get; }

    /// <summary>
    /// Period between timers changes. Set to 0 to disable the periodic change.
    /// </summary>
    int Period { get; }

    /// <summary>
    /// Changes the due time and period between timer changes. 
    /// If Period==0 periodic changes are disabled
    /// </summary>
    /// <param name="dueTime">Time in milliseconds since 1st each start to the 1st change</param>
    /// <param name="period">Interval in milliseconds since timer starts to first change and successive periodic changes. If 0, periodic changes are disabled</param>
    bool ChangeTimer(int dueTime, int period);

  }

  /// <summary>
  /// ILocationStorageReconfigurator for locations and messages
  /// </summary>
  /// <typeparam name="T">ILocationStorage</typeparam>
  public interface ILocationStorageReconfiguratorNotifier<T> : ILocationStorageReconfigurator<T>
    where T : ILocationStorage
  {

    /// <summary>
    /// OneProxy entity type.
    /// </summary>
    ILocationStorageReconfiguratorEntity ReconfiguratorEntity { get; }
  }
}
