using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Text;

namespace Dortarix.QuareVex.General.Statistics.DataProvider
{
    /// <summary>
    /// Base class of statistical data providers for Contact Center Supervisor.
    /// </summary>
    [Serializable()]
    public abstract class StatisticalDataProvider
    {
        /// <summary>
        ///Provides all valid variables for this type of data provider.
        /// </summary>
        /// <returns>Variable dictionary</returns>
        public abstract Dictionary<SDPVariable, bool> GetValidVariables();

        /// <summary>
        /// Checks, if the varable if valid for this type of data provider
        /// </summary>
        /// <param name="variable">variable to check</param>
        /// <returns>true if it is valid</returns>
        protected abstract bool CheckVariable(SDPVariable variable);

        /// <summary>
        /// Default constructor.
        /// </summary>
        protected StatisticalDataProvider(SDPDataTableType type)
        {
            // Type can only be set here, so one instance always serves one data table type.
            Type = type;
            DataTableName = string.Empty;
            IDsColumnName = string.Empty;
            // Every collection starts empty and non-null, so a fresh provider can be serialized or
            // printed without null checks.
            DataProviderIds = new List<int>();
            DataProviderCriteria = new SDPQueryCriteriaList();
            DataProviderVariables = new Dictionary<SDPVariable, bool>();
            RowsIDsDefinition = SDPRowsIDsDefinition.None;
            
            IsCombinedSDP = false;
        }

        /// <summary>
        /// If provider is combined.
        /// </summary>
        public bool IsCombinedSDP { get; protected set; }

        /// <summary>
        /// Criteria for data query.
        /// </summary>
        public ISDPQueryCriteriaList DataProviderCriteria
        {
            get;
            set;
        }

        /// <summary>
        /// IDs to query records for.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2227:CollectionPropertiesShouldBeReadOnly", Justification = "Set can be used by an external application to query statisticsService.")]
        public List<int> DataProviderIds
        {
            get;
            set;
        }

        /// <summary>
        /// Variables to query.
        /// </summary>
        public Dictionary<SDPVariable, bool> DataProviderVariables
        {
            get;
            private set;
        }

        /// <summary>
        /// SQL datatable name.
        /// </summary>
        public string DataTableName
        {
            get;
            set;
        }

        /// <summary>
        /// SQL column name used to query data by IDs. 
        /// </summary>
        public string IDsColumnName
        {
            get;
            set;
        }

        /// <summary>
        /// SPDT type.
        /// </summary>
        public SDPDataTableType Type
        {
            get;
            private set;
        }

        /// <summary>
        /// Rows definition, default is None - all rows will be returned.
        /// </summary>
        public SDPRowsIDsDefinition RowsIDsDefinition
        {
            get;
            set;
        }

        /// <summary>
        /// Get list of SDP variables.
        /// </summary>
        /// <returns>Copy of variables dictionary keys</returns>
        public List<SDPVariable> GetDataProviderVariables()
        {
            // Returns a copy, so a caller changing the list does not change the query.
            return new List<SDPVariable>(DataProviderVariables.Keys);
        }

        /// <summary>
        /// Add variable to the list of variables in the query.
        /// </summary>
        /// <param name="variable">Variable to add</param>
        /// <param name="value">True/false/add/remove variable</param>
        public bool SetSDPVariable(SDPVariable variable, bool value)
        {
            // A rejected variable leaves the dictionary unchanged and returns false.
            if (CheckVariable(variable))
            {
                if(value)
                {
                    DataProviderVariables[variable] = true;
                }
                else
                {
                    // Removing a variable that is not present does nothing; the call still returns
                    // true.
                    DataProviderVariables.Remove(variable);
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// Add all valid variables to the list of variables in the query.
        /// </summary>
        /// <param name="value">True/false/add/remove variable</param>
        public bool SetSDPVariableAll(bool value)
        {
            // Replaces the whole dictionary instead of merging: true enables exactly the valid
            // set, and false clears every variable.
            DataProviderVariables = !value ? new Dictionary<SDPVariable, bool>() : GetValidVariables();
            return true;
        }

        /// <summary>
        /// Add list of variables to the list of variables in the query
        /// </summary>
        /// <param name="listVariables">List of variables to add</param>
        /// <param name="value">True/false/add/remove variable</param>
        public bool SetSDPVariableList(List<SDPVariable> listVariables, bool value)
        {
            // An empty list returns true and changes nothing.
            var result = true;

            // Each variable is handled on its own; rejected ones are skipped and do not undo
            // earlier changes.
            foreach(var variable in listVariables)
            {
                if(CheckVariable(variable))
                {
                    if(value)
                    {
                        DataProviderVariables[variable] = true;
                    }
                    else
                    {
                        DataProviderVariables.Remove(variable);
                    }
                }
                else
                {
                    result = false;
                }
            }
            return result;
        }

        /// <summary>
        /// Make a data table out of the query, preparing it for query to the DB.
        /// </summary>
        /// <returns>Made data table</returns>
        public ISDPDataTable SetToSDPDataTable()
        {
            // The table is built from the current state of this provider, so set the variables,
            // IDs and criteria before calling this.
            return new SDPDataTable(this);
        }

        /// <summary>
        /// String with significant parameters of this provider.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder(this.Type.ToString()).Append("; ");
            sb.Append("#IDs: ").Append(this.DataProviderIds.Count).Append("; ");
            sb.Append("RowsIDsDefinition: ").Append(this.RowsIDsDefinition.ToString()).Append("; ");

            // The count includes all keys, but only the keys whose value is true are printed.
            sb.Append("Variables (").Append(this.DataProviderVariables.Count).Append(") [");
            foreach (SDPVariable var in this.DataProviderVariables.Keys)
            {
                if (this.DataProviderVariables[var])
                {
                    sb.Append(var.ToString()).Append("; ");
                }
            }
            sb.Append("]");

            sb.Append("Criterias: [");
            for (int i = 0; i < this.DataProviderCriteria.Count; i++)
            {
                // Criteria that are not SDPQueryCriteria are skipped without output.
                SDPQueryCriteria criteria = (object)this.DataProviderCriteria[i] as SDPQueryCriteria;
                if (criteria != null)
                {
                    switch (((SDPQueryParameter)criteria.Parameter))
                    {
                        case SDPQueryParameter.AgentID:
                        case SDPQueryParameter.ServiceID:
                        case SDPQueryParameter.MinAlertingSeconds:
                        case SDPQueryParameter.MaxAlertingSeconds:
                        case SDPQueryParameter.AfterSLA:
                        case SDPQueryParameter.TeamID:
                        case SDPQueryParameter.SessionID:
                        case SDPQueryParameter.SiteID:
                        case SDPQueryParameter.SkillID:
                            sb.Append(((SDPQueryParameter)criteria.Parameter).ToString()).Append(" ").Append(criteria.Value.ToString()).Append(";");
                            break;

                        case SDPQueryParameter.ServiceType:
                            // Criteria whose parameter is ServiceType print the enum name rather
                            // than the raw number.
                            sb.Append(((SDPQueryParameter)criteria.Parameter).ToString()).Append(" ").Append(((Dortarix.QuareVex.General.ServiceType)criteria.Value).ToString()).Append(";");
                            break;

                        case SDPQueryParameter.TimeWindow:
                            // A time window is stored in ObjValue rather than Value, so it is
                            // printed from there.
                            sb.Append(((SDPQueryParameter)criteria.Parameter).ToString()).Append(" ").Append(criteria.ObjValue.ToString()).Append(";");
                            break;

                        default:
                            sb.Append(((SDPQueryParameter)criteria.Parameter).ToString()).Append(" ").Append(criteria.Value.ToString()).Append(";");
                            break;

                    }
                }
            }
            sb.Append("]");

            return sb.ToString();
        }

    }
}
