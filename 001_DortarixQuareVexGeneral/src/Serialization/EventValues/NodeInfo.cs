using System;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents the information of a node from a properties file
    /// </summary>
    [Serializable]
    public class NodeInfo : INodeInfo
    {
        /// <summary>
        /// Gets set the type of operation for a node (AddNode, RemoveNode or ChangeNode)
        /// </summary>
        public NodeOperationType OperationType { get; set; }

        /// <summary>
        /// Gets set the Public IP Address where the Node is running
        /// </summary>
        public string PublicIP { get; set; }

        /// <summary>
        /// Gets set the Public Port where the Node is listening incoming messages
        /// </summary>
        public int PublicPort { get; set; }

        /// <summary>
        /// Gets set the Private IP Address where the node is listening
        /// </summary>
        public string PrivateIP { get; set; }

        /// <summary>
        /// Gets set the application type of the Node (Common application or Top Application)
        /// </summary>
        public ComponentAppType ComponentAppType { get; set; }

        /// <summary>
        /// A list of entity types supported by the component
        /// </summary>
        public EntityType[] EntityTypes { get; set; }
    }
}
