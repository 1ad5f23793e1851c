/*
 * Kinds of recording by media, numbered consecutively from 300 to 306.
 */
namespace Dortarix.QuareVex.General
{
	public enum RecordingType
	{
		Call				= 300,
		IM					= 301,
        Email				= 302,
        Screen				= 303,
        Facebook			= 304,
        Twitter				= 305,
        Data				= 306
	}
}
