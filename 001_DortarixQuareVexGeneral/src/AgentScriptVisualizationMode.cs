/*
 * Three modes for showing agent scripts, numbered from zero.
 */
namespace Dortarix.QuareVex.General
{
    public enum AgentScriptVisualizationMode { Off, Automatic, Popup }
}
