/*
 * An inbound service or one of four outbound kinds, numbered 500 to 504.
 */
namespace Dortarix.QuareVex.General
{
	public enum ServiceType
	{
		Inbound				= 500,
		OutboundPower		= 501,
		OutboundPreview		= 502,
		OutboundPredictive	= 503,
        OutboundIVR = 504
    }
}
