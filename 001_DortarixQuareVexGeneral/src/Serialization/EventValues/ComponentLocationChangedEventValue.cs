using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Serialization.EventValues
{
    /// <summary>
    /// This class represents an event value for a component location changed that
    /// suports operations like: AddComponentLocation, RemoveComponentLocation or ChangeComponentLocation
    /// </summary>
    [Serializable]
    public class ComponentLocationChangedEventValue : CommonEventValue, IComponentLocationEventValue
    {
        /// <summary>
        /// Constructor that represents a new event value of component location event change
        /// </summary>
        /// <param name="eventType">Type of operation for the component location.. it can be 
        /// AddComponentLocation, RemoveComponentLocation or ChangeComponentLocation
        /// </param>
        /// <param name="nodes">A list of nodes that belong to the component</param>
        public ComponentLocationChangedEventValue(Event.ComponentLocation eventType, IList<INodeInfo> nodes)
        {
            EventType = eventType;
            Nodes = nodes;
        }

        /// <summary>
        /// Gets set the type of opreation for the component as:
        /// AddComponentLocation, RemoveComponentLocation or ChangeComponentLocation
        /// </summary>
        public Event.ComponentLocation EventType { get; protected set; }

        /// <summary>
        /// Gets set a list of nodes as a IList.. every
        /// INodeInfo object represents a node
        /// </summary>
        public IList<INodeInfo> Nodes { get; protected set; }
    }
}
