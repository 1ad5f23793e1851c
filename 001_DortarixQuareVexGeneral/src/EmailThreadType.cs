/*
 * Email thread sources: Runtime is 0, History is 1.
 */
namespace Dortarix.QuareVex.General
{
	public enum EmailThreadType
	{
		Runtime			=	0,
		History			=	1
	}
}
