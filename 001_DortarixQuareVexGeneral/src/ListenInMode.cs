/*
 * Flags enum in which VoiceScreen, 17, equals Voice (1) combined with Screen (16).
 */
using System;

namespace Dortarix.QuareVex.General
{
    [Flags]
    public enum ListenInMode
    {
        Voice = 1,
        Screen = 16,
        VoiceScreen = 17
    }
}
