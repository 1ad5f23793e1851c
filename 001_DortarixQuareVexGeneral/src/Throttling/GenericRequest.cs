/*
 * Wraps one method call as a throttled request that runs it by reflection on a handler object and
 * reports the outcome through the callback passed to the base class. The constructor stores the
 * caller's identity, which the overridden properties expose, along with a type name, a method
 * name, the target and its arguments. Execute stamps start and end times around the call. Its
 * finally block hands the result and exception to InvokeCallback, so the callback runs on success
 * and on failure alike.
 */
using System;
using System.Reflection;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.Throttling
{
    public class GenericRequest: BaseRequest
    {
        private string instance;
        private RequestType requestType;
        private int userID;
        private string username;
        private string type;
        private string method;
        private object handler;
        private object[] parameters;
        
        public GenericRequest(
            string instance, RequestType requestType,
            int userId, string userName, 
            string type, string method, object handler, object[] parameters,
            Action<IRequest, object, Exception> callbackAction, 
            int requestTimeout)
            :
            base(requestTimeout, callbackAction)
        {

            this.instance = instance;
            this.requestType = requestType;
            this.userID = userId;
            this.username = userName;
            this.type = type;
            this.method = method;
            this.handler = handler;
            this.parameters = parameters;
            
        }

        public override string Instance
        {
            get { return this.instance; }
        }

        public override RequestType RequestType
        {
            get { return this.requestType; }
        }

        public override int UserId
        {
            get { return this.userID; }
        }

        public override string UserName
        {
            get { return this.username; }
        }

        public override void Execute()
        {
            object result = null;
            Exception resultException = null;
            try
            {
                this.StartExecution = System.DateTime.Now;
                // If Type.GetType cannot resolve the name it returns null, and the resulting
                // NullReferenceException lands in the general catch below. NonPublic is included,
                // so private and internal instance methods can be invoked as well.
                result = Type.GetType(this.type).InvokeMember(
                    this.method, 
                    BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.InvokeMethod | BindingFlags.FlattenHierarchy,
                    null,
                    this.handler,
                    this.parameters,
                    System.Globalization.CultureInfo.InvariantCulture
                    );
                
                
            }
            catch (TargetInvocationException ex)
            {
                    // Reflection wraps anything the invoked method throws in
                    // TargetInvocationException, so unwrapping gives the callback the method's own
                    // exception.
                    resultException = ex.InnerException;
                    ThrottlingManager.WriteAll(Level.FullDebug, "GenericRequest.Execute + Ex: " + resultException);
            }
            catch (Exception ex)
            {
                    resultException = ex;
                    ThrottlingManager.WriteAll(Level.FullDebug, "GenericRequest.Execute + Ex: " + resultException);
            }
            finally
            {
                // Both timestamps are set before the callback runs, so the callback sees a
                // finished execution window.
                this.EndExecution = System.DateTime.Now;
                this.InvokeCallback(result, resultException);
            }
        }

    }
}
