/*
 * Script lifecycle: run, main entry, and stop, optionally forced.
 */
using Dortarix.QuareVex.General.Remoting;
using System;

namespace Dortarix.QuareVex.General
{
    public interface IScript
    {
        void Run();
        void Main();
        void Stop();
        void Stop(bool mustStopScript);

        /// <summary>
        /// Obsolete with error set to true, so any call to Clean fails to compile.
        /// </summary>
        [Obsolete("Use IScript.Stop instead wich automatically calls this method.", true)]
        void Clean();
    }
}
