/*
 * Script-run delegate that also takes a script file and configuration.
 */
namespace Dortarix.QuareVex.General
{
    public delegate void AsyncRunScriptExtend(IScriptContext scriptContext, IService service, ScriptType type, string scriptFile, string scriptConfig);
}
