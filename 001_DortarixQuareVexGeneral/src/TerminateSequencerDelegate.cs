/*
 * Delegate called with a Sequencer that returns nothing.
 */
using Dortarix.Tools;

namespace Dortarix.QuareVex.General
{
    public delegate void TerminateSequencerDelegate(Sequencer sequencer);
}
