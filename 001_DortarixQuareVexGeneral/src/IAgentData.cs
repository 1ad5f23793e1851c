/*
 * Declares read-only settings for one agent: identity, softphone and SIP details, recording
 * percentages, site, outgoing addresses, interaction limits and feature switches.
 */
using System;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General
{
	public interface IAgentData
	{
		int AgentID { get; }

		string UserName { get; }

		string AgentName { get; }

		bool HasSoftPhone { get; }

		string DefaultSipAddress { get; }

		int RecordCallsPercentage { get; }

		int RecordScreenPercentage { get; }

		/// <summary>
		/// Takes a host and a domain name, so the result may differ from one machine to another for
		/// the same agent.
		/// </summary>
		IAgentExtensionConfig GetAgentExtensionConfig(string hostname, string domainName);

		ISite AgentSite { get; }

		[Obsolete("This property is deprecated. Use the 'RecordCallsPercentage' property instead.")]
		bool CallRecord { get; }

		[Obsolete("This property is deprecated. Use the 'RecordScreenPercentage' property instead.")]
		bool ScreenRecord { get; }

		List<string> OutgoingAddresses { get; }

		bool AllowDirectCalls { get; }

		int MaxNumberSimultaneousInteractions { get; }

		string SIPPassword { get; }

		bool TimeClock { get; }

		/// <summary>
		/// Nullable, so callers must handle a third state besides true and false.
		/// </summary>
		bool? EnableServiceSelection { get; }
	}
}
