/*
 * Parameterless delegate type for a ping call with no result.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncPing();
}
