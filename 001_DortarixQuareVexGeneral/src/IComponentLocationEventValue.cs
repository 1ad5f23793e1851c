/*
 * Location change for components: the affected INodeInfo nodes and a ComponentLocation kind taken
 * from Event.
 */
using System.Collections.Generic;
using static Dortarix.QuareVex.General.Event;

namespace Dortarix.QuareVex.General
{
    public interface IComponentLocationEventValue : ICommonEventValue
    {   
        IList<INodeInfo> Nodes { get; }
        ComponentLocation EventType { get; }
    }
}
