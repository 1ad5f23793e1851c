/*
 * Kinds of script, numbered 0 to 3, with Initial as the default.
 */
namespace Dortarix.QuareVex.General
{
    public enum ScriptType
    {
        Initial = 0,
        Service = 1,
        Queue = 2,
        PostCall = 3
    }
}
