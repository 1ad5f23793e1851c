/*
 * Starts and stops scripts for a service and a script type. RunScript comes with or without an
 * AsyncCallback and can name the script file, configuration and calendar. Stop takes a script ID.
 * Each On method has the (object, NotifierServiceEventArgs) handler shape.
 */
using System;

using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General
{
    public interface IScriptEngine
    {
        void RunScript(IScriptContext scriptContext, IService service, ScriptType type);

        void RunScript(AsyncCallback callback, object state, IScriptContext scriptContext, IService service, ScriptType type);

        /// <summary>
        /// Obsolete without error, so calls compile with a warning. The next overload adds
        /// calendarName.
        /// </summary>
        [Obsolete("Please use RunScript with calendar name, this one gets the default calendar name")]
        void RunScript(IScriptContext scriptContext, IService service, ScriptType type, string scriptFile, string scriptConfig);

        void RunScript(IScriptContext scriptContext, IService service, ScriptType type, string scriptFile, string scriptConfig, string calendarName);

        void Stop(int scriptID);

        object GetServicesCalendarConfiguration();

        void OnScriptChanged(object source, NotifierServiceEventArgs e);

        void OnServiceStateChanged(object source, NotifierServiceEventArgs e);

        void OnDaySetChanged(object SourceOfEvent, NotifierServiceEventArgs e);

        void OnInstanceBooted(object source, NotifierServiceEventArgs e);

        void OnAnyNotification(object source, NotifierServiceEventArgs e);
    }

}
