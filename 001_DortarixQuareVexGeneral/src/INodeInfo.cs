/*
 * Describes a node: its operation modes as flags, public and private addresses, public port, app
 * type and entity types.
 */
using System;
using Dortarix.QuareVex.General;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{

    /// <summary>
    /// This is a flags enum, and All is Local | Remoting, which is 3.
    /// </summary>
    [Flags]
    public enum NodeOperationType
    {

        None = 0x00000000,

        Local = 0x00000001,

        Remoting = 0x00000002,

        All = (Remoting | Local)

    }

    public interface INodeInfo
    {

        NodeOperationType OperationType { get; }

        string PublicIP { get; }

        int PublicPort { get; }

        string PrivateIP { get; }

        ComponentAppType ComponentAppType { get; }

        EntityType[] EntityTypes { get; }

    }

}
