/*
 * Kinds of session, numbered consecutively from 3300 to 3306.
 */
namespace Dortarix.QuareVex.General
{
	public enum SessionType
	{
		Inbound				= 3300,
		Manual				= 3301,
		Power				= 3302,
		Preview				= 3303,
		Predictive			= 3304,
		OutboundIVR			= 3305,
        DirectCall          = 3306
    }
}
