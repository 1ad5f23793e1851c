/*
 * Holds the database object names that data access code passes as command text: stored procedures
 * under dbo, two views, and two script-engine procedures in a nested class. Each string must match
 * the database object's name exactly, suffix included, because it is sent to the server as
 * written.
 */
namespace Dortarix.QuareVex.General.Storage
{
    public static class AliasProvisioning
    {
        /// <summary>
        /// These fields are static readonly rather than const, so assemblies that read them get the
        /// current value at run time instead of a copy compiled into them.
        /// </summary>
        public static readonly string spRouterServiceStart = "[dbo].[spRouterServiceStart_v_2_5_1_4]";
        public static readonly string spRouterSessionIns = "[dbo].[spRouterSessionIns_v_2_5_4_4]";
        public static readonly string spRouterSessionSet = "[dbo].[spRouterSessionSet_v_2_5_4_4]";
        public static readonly string spRouterSessionGet = "[dbo].[spRouterSessionGet_v_2_5_4_4]";
        public static readonly string spRouterServices = "[dbo].[spRouterServices_v_2_5_4_2]";

        public static readonly string spRouterSessionsByAgent = "[dbo].[spRouterSessionsByAgent_v_2_5_4_4]";
        public static readonly string spRouterSessionsByService = "[dbo].[spRouterSessionsByService_v_3_6_0]";
        public static readonly string spRouterAgentAssign = "[dbo].[spRouterAgentAssign_v_3_6_0]";

        public static readonly string spRouterAgentGet = "[dbo].[spRouterAgentGet]";
        public static readonly string spRouterAgentSet = "[dbo].[spRouterAgentSet_v_2_5_3_6]";

        public static readonly string spWSGetBusinessOutcomes = "[dbo].[spWSGetBusinessOutcomes]";

        public static readonly string spContactManagementQueueImport = "[dbo].[spContactManagementQueueImport_v_2_5_4_1100]";

        public static readonly string spSupervisorSDKAgentInsert = "[dbo].[spSupervisorSDKAgentInsert_v_2_5_4_2]";

        public static readonly string spStatisticsGetRuntimeSessionsData = "[dbo].[spStatisticsGetRuntimeSessionsData_v_2_5_3_0]";

        public static readonly string spStatisticsGetRuntimeAgentSessionsData = "[dbo].[spStatisticsGetRuntimeAgentSessionsData_v_2_5_3_0]";

        public static readonly string spSDKOutboundGetContacts = "[dbo].[spSDKOutboundGetContacts_v_3_6_0]";
        public static readonly string spSDKOutboundUpdateContactState = "[dbo].[spSDKOutboundUpdateContactState_v_2_5_4_3]";

        /// <summary>
        /// Unbracketed names such as this one and the bracketed form used above name objects the
        /// same way in T-SQL; brackets only matter when a name needs quoting.
        /// </summary>
        public static readonly string spOutboundInsertRequest = "dbo.spOutboundInsertRequest";

        public static readonly string spCMStartList = "dbo.spCMStartList";
        public static readonly string spCMStopList = "dbo.spCMStopList";
        public static readonly string spCMloadContactsByListIDS = "dbo.spCMloadContactsByListIDS";
        public static readonly string spCMUnloadContactsByListIDS = "dbo.spCMUnloadContactsByListIDS";
        public static readonly string spCMDeleteList = "dbo.spCMDeleteList";
        public static readonly string spCMCleanDeletedLists = "[dbo].[spCMCleanDeletedLists]";

        /// <summary>
        /// The two vw entries name views, so they are meant for queries rather than for execution
        /// as stored procedures.
        /// </summary>
        public static readonly string vwRouterSessionsAvailable = "[dbo].[vwRouterSessionsAvailable_v_2_5_2_1]";
        public static readonly string vwRouterSessionsForAgent = "[dbo].[vwRouterSessionsForAgent_v_2_5_2_1]";

        public static class ScriptEngine
        {
            /// <summary>
            /// Unlike the outer fields, these are const, so the compiler copies their values into
            /// every calling assembly; changing one requires rebuilding those callers.
            /// </summary>
            public const string spScriptEngineScriptGetURL = "[dbo].[spScriptEngineScriptGetURL_v_2_5_3_2]";
            public const string spScriptEngineScriptStart = "[dbo].[spScriptEngineScriptStart_v_2_5_3_2]";
        }
    }
}
