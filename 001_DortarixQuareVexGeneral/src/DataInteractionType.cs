/*
 * Data interaction types; URL is the only one, valued 0.
 */
namespace Dortarix.QuareVex.General
{
	public enum	DataInteractionType
	{
		URL		= 0
    }

}
