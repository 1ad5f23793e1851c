using System;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// This class creates the object ReportingServiceConfiguration using IReportingServicesConfiguration
    /// </summary>
    [Serializable]
    public class ReportingServicesConfiguration : IReportingServicesConfiguration
    {
        #region Consts

        private readonly string reportingServicesURL;
        private readonly string reportingServicesUsername;
        private readonly string reportingServicesPassword;
        private readonly string reportingServicesDomain;

        #endregion
        #region Constructor

        public ReportingServicesConfiguration(string reportingServicesURL, string reportingServicesUsername, string reportingServicesPassword, string reportingServicesDomain)
        {
            this.reportingServicesDomain = reportingServicesDomain;
            this.reportingServicesPassword = reportingServicesPassword;
            this.reportingServicesURL = reportingServicesURL;
            this.reportingServicesUsername = reportingServicesUsername;
        }

        #endregion
        #region IReportingServicesConfiguration

        /// <summary>
        /// Gets get reporting services url
        /// </summary>
        public string URL
        {
            get { return reportingServicesURL; }
        }

        /// <summary>
        /// Gets reporting services username
        /// </summary>
        public string Username
        {
            get { return reportingServicesUsername; }
        }

        /// <summary>
        /// Gets reporting services User Password
        /// </summary>
        public string Password
        {
            get { return reportingServicesPassword; }
        }

        /// <summary>
        /// Gets reporting services domain for the User
        /// </summary>
        public string Domain
        {
            get { return reportingServicesDomain; }
        }

        #endregion
    }
}
