/*
 * Email view modes: Read is 0, Edit is 1.
 */
namespace Dortarix.QuareVex.General
{
    public enum EmailDisplayMode 
    {
        Read = 0,
        Edit = 1
    }

}
