/*
 * Email kinds, explicitly numbered from Input 0 to Redirect 8.
 */
namespace Dortarix.QuareVex.General
{
	public enum EmailType
	{
		Input		=	0,
		Reply		=	1,
		ReplyAll	=	2,
		Forward		=	3,
		Default		=	4,
		Unknown		=	5,
		Transfer	=	6,
		New			=	7,
        Redirect    =   8
	}
}
