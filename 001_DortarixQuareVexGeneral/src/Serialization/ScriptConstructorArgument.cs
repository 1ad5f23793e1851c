/*
 * Bundles the arguments needed to construct a script (its type, context, script and config URLs,
 * an optional domain-location URL and a discovery API URL map) and turns them into and out of
 * BinaryFormatter byte arrays. GetBytes serializes the instance, and the static GetInstance
 * rebuilds one from such bytes.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using System.Collections.Generic;

namespace Dortarix.QuareVex.General.Serialization
{
    /// <summary>
    /// BinaryFormatter requires this attribute, and every object in the public fields, such as the
    /// context and the dictionary, must also be serializable or Serialize throws.
    /// </summary>
    [Serializable]
    public class ScriptConstructorArgument
    {
        public IScriptContext _cinfo;
        public string _configURL;
        public ScriptType _scriptType;
        public string _scriptURL;
        public string _scriptDomainLocationURL;
        public IDictionary<string, string> _discoveryApiUrl;

        /// <summary>
        /// Chains to the five-argument constructor with a null domain-location URL; both leave
        /// _discoveryApiUrl null.
        /// </summary>
        public ScriptConstructorArgument(ScriptType _type, IScriptContext cinfo, String scriptURL, String configURL) :
            this(_type, cinfo, scriptURL, configURL, null) { }

        public ScriptConstructorArgument(ScriptType _type, IScriptContext cinfo, String scriptURL, String configURL, String scriptDomainLocationURL)
        {
            _cinfo = cinfo;
            _configURL = configURL;
            _scriptURL = scriptURL;
            _scriptType = _type;
            _scriptDomainLocationURL = scriptDomainLocationURL;
        }

        public ScriptConstructorArgument(ScriptType _type, IScriptContext cinfo, String scriptURL, String configURL, String scriptDomainLocationURL, IDictionary<string, string> discoveryApiUrl)
        {
            _cinfo = cinfo;
            _configURL = configURL;
            _scriptURL = scriptURL;
            _scriptType = _type;
            _scriptDomainLocationURL = scriptDomainLocationURL;
            _discoveryApiUrl = discoveryApiUrl;
        }

        public byte[] GetBytes()
        {
            BinaryFormatter fm = new BinaryFormatter();
            fm.TypeFormat = FormatterTypeStyle.TypesWhenNeeded;
            // Simple assembly style writes assembly names without version details, and
            // TypesWhenNeeded writes type information only where a field's declared type does not
            // fix it.
            fm.AssemblyFormat = FormatterAssemblyStyle.Simple;
            MemoryStream s = new MemoryStream();
            fm.Serialize(s, this);
            s.Close();
            // MemoryStream.ToArray still works after Close, so the bytes survive closing the
            // stream.
            return s.ToArray();
        }

        public static ScriptConstructorArgument GetInstance(byte[] binary)
        {
            // Null or empty input gives null rather than an exception.
            if (binary == null) return null;
            if (binary.Length == 0) return null;
            MemoryStream s = new MemoryStream(binary, false);
            BinaryFormatter fm = new BinaryFormatter();
            Object o = fm.Deserialize(s);
            s.Close();
            // The cast throws InvalidCastException if the bytes held some other type.
            return (ScriptConstructorArgument)o;
        }
    }
}
