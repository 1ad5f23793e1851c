/*
 * Delegate that runs a script of a given type for a service.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncRunScript(IScriptContext scriptContext, IService service, ScriptType type);
}
