/*
 * Holds the names of the SQL Server stored procedures that reporting code calls, each written as a
 * bracketed, schema-qualified name. The members mix const, whose values are compiled into every
 * calling assembly, with static readonly, whose values are read at run time. If a const value
 * changes, assemblies that use it must be recompiled, or they keep calling the procedure named in
 * the old value.
 */
namespace Dortarix.QuareVex.General.Storage
{
    public static class AliasReporting
    {
        /// <summary>
        /// Callers take each entry verbatim as the procedure name, so a change to one string
        /// changes which database procedure is called. Keep the brackets and the schema prefix.
        /// </summary>
        public const string spReportAgentPreviewDetailInsert = "[dbo].[spReportAgentPreviewDetailInsert_v_3_5_8]";
        public static readonly string spReportQueueInteractionDetailInsert = "[dbo].[spReportQueueInteractionDetailInsert_v_3_5_8]";
        public const string spReportQueueContextInsert = "[dbo].[spReportQueueContextInsert_v_2_5_2_0]";
        public static readonly string spReportPredictiveInteractionDetailInsert = "[dbo].[spReportPredictiveInteractionDetailInsert_v_3_5_8]";
        public const string spReportAgentInteractionDetailInsert = "[dbo].[spReportAgentInteractionDetailInsert_v_3_5_8]";
        public static readonly string spReportContactIDUpdate = "[dbo].[spReportContactIDUpdate_v_2_5_4_0]";
        public const string spReportInsertAgentState = "[dbo].[spReportInsertAgentState_v_3_5_7]";
        public static readonly string spReportSplitShelfsStateByPeriods = "[dbo].[spReportSplitShelfsStateByPeriods_v_2_5_4_2]";
        public static readonly string spReportSplitAgentsStateByPeriods = "[dbo].[spReportSplitAgentsStateByPeriods_v_3_5_7]";
        public static readonly string spReportShelfInteractionDetailInsert = "[dbo].[spReportShelfInteractionDetailInsert_v_2_5_4_2]";
        public static readonly string spReportOutboundOutcomeUpdate = "[dbo].[spReportOutboundOutcomeUpdate_v_2_5_4_2]";
        public static readonly string spReportBusinessOutcomeUpdate = "[dbo].[spReportBusinessOutcomeUpdate_v_2_5_4_2]";
        public static readonly string spInsertBusinessData = "[dbo].[spInsertBusinessData_v_2_5_4_2]";
    }
}
