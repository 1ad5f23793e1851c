/*
 * Manages a scripting domain: init and unload, clearing file, XML and service caches, precompiling
 * a script file, and creating an IScript for it from an object array of arguments.
 */
using System;
using System.Collections.Generic;

using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
    public interface IScriptingDomain
    {

        void UnLoad();

        void Init();

        void StateClean();

        void FileCacheFlush();
        
        void XmlFileCacheFlush();
        
        void FileCacheRemove(string fileName, bool recompile);

        void ServiceCacheFlush();

        void PreCompile(String onexmlfile);

        IScript GetInstanceFor(String onexmlfile, Object[] arguments);

        void UpdateConfigurationParameters(Dictionary<String, String> configurationParameters);

        Dictionary<String, String> LoadedAssemblies { get; }

        /// <summary>
        /// Dispose is declared here directly, not through IDisposable, so a using statement does
        /// not accept this interface type.
        /// </summary>
        void Dispose();

        void RefreshComponentLocation(IComponentLocationEventValue eventValue);

    }

}
