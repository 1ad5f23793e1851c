/*
 * Declares softphone connection settings: a default SIP address, outbound proxy credentials,
 * signalling transport, SRTP mode with separate RTP and RTCP encryption flags and an RTP
 * authentication flag, a log file path and a WebSocket URL.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
	public interface IAgentExtensionConfig
	{
		bool HasSoftPhone { get; }

		string DefaultSipAddress { get; }

		string OutboundProxyAddress { get; }

		string OutboundProxyUsername { get; }

		string OutboundProxyPassword { get; }

		SignallingTransport Transport { get; }

		SRTPMode SRTPMode { get; }

		bool EncryptRTP { get; }

		bool EncryptRTCP { get; }

		bool AuthenticateRTP { get; }

		string SRTPLogFile { get; }

		string WebSocketUrl { get; }
	}
}
