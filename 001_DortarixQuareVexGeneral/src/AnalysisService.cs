using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Represents the chosen analysis Service for a given usergroup (aka Thread).
    /// </summary>
    [Serializable]
    public class AnalysisService : ISerializable
    {
        private string dwSystemName = string.Empty;
        private string dwDataSource = string.Empty;
        private string dwInitialCatalog = string.Empty;
        private string dwUser = string.Empty;
        private string dwPassword = string.Empty;
        private string asInitialCatalog = string.Empty;
        private string asDataSource = string.Empty;
        private string asPumpURL = string.Empty;
        private string asUsername = string.Empty;
        private string asPassword = string.Empty;
        private string asDomain = string.Empty;
        private List<DataWarehouseInstance> dwInstances = new List<DataWarehouseInstance>();
        private bool isValidAnalysis;

        /// <summary>
        /// Default constructor of the Analysis Service class.
        /// </summary>
        public AnalysisService()
        {
            this.IsValidAnalysis = false;
        }

        /// <summary>
        /// Constructor of the Analysis Service class.
        /// </summary>
        public AnalysisService(
            string dWDataSource,
            string dWInitialCatalog,
            string dWUser,
            string dWPassword,
            string aSInitialCatalog,
            string aSDataSource,
            string aSPumpURL,
            string aSUsername,
            string aSPassword,
            string aSDomain,
            List<DataWarehouseInstance> dwInstances,
            string dwSystemName)
        {
            this.DWSystemName = dwSystemName;
            this.DWDataSource = dWDataSource;
            this.DWInitialCatalog = dWInitialCatalog;
            this.DWUser = dWUser;
            this.DWPassword = dWPassword;
            this.ASInitialCatalog = aSInitialCatalog;
            this.ASDataSource = aSDataSource;
            this.ASPumpURL = aSPumpURL;
            this.ASUsername = aSUsername;
            this.ASPassword = aSPassword;
            this.ASDomain = aSDomain;
            this.DWInstances = dwInstances;
            this.IsValidAnalysis = true;
        }

        /// <summary>
        /// Represents the Analysis Service DWSystemName
        /// </summary>
        public string DWSystemName
        {
            get
            {
                return this.dwSystemName;
            }

            private set
            {
                this.dwSystemName = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service DWDataSource
        /// </summary>
        public string DWDataSource
        {
            get
            {
                return this.dwDataSource;
            }

            private set
            {
                this.dwDataSource = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service DWInitialCatalog
        /// </summary>
        public string DWInitialCatalog
        {
            get
            {
                return this.dwInitialCatalog;
            }

            private set
            {
                this.dwInitialCatalog = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service DWUser
        /// </summary>
        public string DWUser
        {
            get
            {
                return this.dwUser;
            }

            private set
            {
                this.dwUser = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service DWPassword
        /// </summary>
        public string DWPassword
        {
            get
            {
                return this.dwPassword;
            }

            private set
            {
                this.dwPassword = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASInitialCatalog
        /// </summary>
        public string ASInitialCatalog
        {
            get
            {
                return this.asInitialCatalog;
            }

            private set
            {
                this.asInitialCatalog = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASDataSource
        /// </summary>
        public string ASDataSource
        {
            get
            {
                return this.asDataSource;
            }

            private set
            {
                this.asDataSource = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASPumpURL
        /// </summary>
        public string ASPumpURL
        {
            get
            {
                return this.asPumpURL;
            }

            private set
            {
                this.asPumpURL = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASUsername
        /// </summary>
        public string ASUsername
        {
            get
            {
                return this.asUsername;
            }

            private set
            {
                this.asUsername = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASPassword
        /// </summary>
        public string ASPassword
        {
            get
            {
                return this.asPassword;
            }

            private set
            {
                this.asPassword = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service ASDomain
        /// </summary>
        public string ASDomain
        {
            get
            {
                return this.asDomain;
            }

            private set
            {
                this.asDomain = value == null ? string.Empty : value;
            }
        }

        /// <summary>
        /// Represents the Analysis Service DWInstances List
        /// </summary>
        public List<DataWarehouseInstance> DWInstances
        {
            get
            {
                return this.dwInstances;
            }

            private set
            {
                this.dwInstances = value == null ? new List<DataWarehouseInstance>() : value;
            }
        }

        /// <summary>
        /// Represents if the current instance is a valid analysis or not.
        /// </summary>
        public bool IsValidAnalysis
        {
            get
            {
                return this.isValidAnalysis;
            }

            private set
            {
                this.isValidAnalysis = value;
            }
        }

        /// <summary>
        /// Verifies if The DW Instances have the instance name passed by parameter.
        /// </summary>
        /// <param name="instanceName">Instance name.</param>
        /// <returns>Retrieves true if it contains the instance, false otherwise.</returns>
        public bool ContainsInstance(string instanceName)
        {
            return this.DWInstances.Any(InstanceName => string.Equals(instanceName, InstanceName.InstanceName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Verifies if The DW Instances have the instance name passed by parameter and if the instance passed is default.
        /// </summary>
        /// <param name="instanceName">Instance name.</param>
        /// <returns>Retrieves true if it contains the instance, false otherwise.</returns>
        public bool ContainsInstanceIsDefault(string instanceName)
        {
            return this.DWInstances.Any(InstanceName => string.Equals(instanceName, InstanceName.InstanceName, StringComparison.OrdinalIgnoreCase) && InstanceName.IsDefault);
        }

        /// <summary>
        /// Represents the current class in a string form.
        /// </summary>
        /// <returns>Returns a string form of the current class.</returns>
        public override string ToString()
        {
            string dwInstancesToString = string.Empty;
            for (int i = 0; i < this.DWInstances.Count; i++)
            {
                dwInstancesToString += this.DWInstances[i].InstanceName;
                if (this.DWInstances[i].IsDefault)
                {
                    dwInstancesToString += " (Default)";
                }

                if (i < this.DWInstances.Count - 1)
                {
                    dwInstancesToString += ", ";
                }
            }

            return "DWSystemName: " + this.DWSystemName +
                " DWDataSource: " + this.DWDataSource +
                " DWInitialCatalog: " + this.DWInitialCatalog +
                " DWUser: " + this.DWUser +
                " ASInitialCatalog: " + this.ASInitialCatalog +
                " ASDataSource: " + this.ASDataSource +
                " ASPumpURL: " + this.ASPumpURL +
                " ASUsername: " + this.ASUsername +
                " ASDomain: " + this.ASDomain +
                " DWInstances: " + dwInstancesToString;
        }

        /// <summary>
        /// Populate an existing binary format formatter with the object data.
        /// </summary>
        /// <param name="info">Serialization binary format formatter instance.</param>
        /// <param name="context">The streaming context information.</param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("DWSystemName", this.DWSystemName);
            info.AddValue("DWDataSource", this.DWDataSource);
            info.AddValue("DWInitialCatalog", this.DWInitialCatalog);
            info.AddValue("DWUser", this.DWUser);
            info.AddValue("DWPassword", this.DWPassword);
            info.AddValue("ASInitialCatalog", this.ASInitialCatalog);
            info.AddValue("ASDataSource", this.ASDataSource);
            info.AddValue("ASPumpURL", this.ASPumpURL);
            info.AddValue("ASUsername", this.ASUsername);
            info.AddValue("ASPassword", this.ASPassword);
            info.AddValue("ASDomain", this.ASDomain);
            info.AddValue("DWInstances", this.DWInstances);
            info.AddValue("IsValidAnalysis", this.IsValidAnalysis);
        }

        /// <summary>
        /// Serialization special constructor.
        /// </summary>
        /// <param name="info">Serialization instance.</param>
        /// <param name="context">The streaming context information.</param>
        public AnalysisService(SerializationInfo info, StreamingContext context)
        {
            this.DWSystemName = info.GetString("DWSystemName");
            this.DWDataSource = info.GetString("DWDataSource");
            this.DWInitialCatalog = info.GetString("DWInitialCatalog");
            this.DWUser = info.GetString("DWUser");
            this.DWPassword = info.GetString("DWPassword");
            this.ASInitialCatalog = info.GetString("ASInitialCatalog");
            this.ASDataSource = info.GetString("ASDataSource");
            this.ASPumpURL = info.GetString("ASPumpURL");
            this.ASUsername = info.GetString("ASUsername");
            this.ASPassword = info.GetString("ASPassword");
            this.ASDomain = info.GetString("ASDomain");
            this.IsValidAnalysis = info.GetBoolean("IsValidAnalysis");
            this.DWInstances = (List<DataWarehouseInstance>)info.GetValue("DWInstances", typeof(List<DataWarehouseInstance>));
        }

        /// <summary>
        /// Equals method override.
        /// </summary>
        /// <param name="obj">Object instance.</param>
        /// <returns>Retrieves true or false as per object type.</returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            AnalysisService analysisService = obj as AnalysisService;

            if (analysisService == null)
            {
                return false;
            }

            return this.DWSystemName == analysisService.DWSystemName
                && this.DWDataSource == analysisService.DWDataSource
                && this.DWInitialCatalog == analysisService.DWInitialCatalog
                && this.DWUser == analysisService.DWUser
                && this.DWPassword == analysisService.DWPassword
                && this.ASInitialCatalog == analysisService.ASInitialCatalog
                && this.ASDataSource == analysisService.ASDataSource
                && this.ASPumpURL == analysisService.ASPumpURL
                && this.ASUsername == analysisService.ASUsername
                && this.ASPassword ==  analysisService.ASPassword
                && this.ASDomain == analysisService.ASDomain;
        }

        /// <summary>
        /// HashCode Method override.
        /// </summary>
        /// <returns>Returns the hash code for this instance.</returns>
        public override int GetHashCode()
        {
            return unchecked(
                ((((((((((17 * 23 + this.DWSystemName.GetHashCode())
                * 23 + this.DWDataSource.GetHashCode())
                * 23 + this.DWInitialCatalog.GetHashCode())
                * 23 + this.DWUser.GetHashCode())
                * 23 + this.DWPassword.GetHashCode())
                * 23 + this.ASInitialCatalog.GetHashCode())
                * 23 + this.ASDataSource.GetHashCode())
                * 23 + this.ASPumpURL.GetHashCode())
                * 23 + this.ASUsername.GetHashCode())
                * 23 + this.ASPassword.GetHashCode())
                * 23 + this.ASDomain.GetHashCode());
        }
    }
}
