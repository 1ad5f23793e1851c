using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

using Dortarix.Tools.Trace;
using Dortarix.QuareVex.General.OneSocket;
using System.Reflection;

namespace Dortarix.QuareVex.General.Throttling
{
    public class OneSocketRequest: BaseRequest
    {
        
        private OneSocketListener listener;
        private OneSocketRequestInfo request;
        private OneSocketListener.ConnectionInfo connectionInfo;
        private RequestType requestType;
        private object handler;
        
        static readonly Dictionary<string, RequestType> requestMap = new Dictionary<string, RequestType>() 
        {
            {"IAgentStateless", RequestType.Agent}
        };

        public OneSocketRequest(OneSocketListener listener, OneSocketRequestInfo request,
            OneSocketListener.ConnectionInfo connectionInfo, object handler)
            : 
            base(request != null ? request.RequestTimeout : -1, null)
        {

            if (request == null)
            {
                throw new ArgumentNullException("request");
            }

            this.listener = listener;

            this.request = request;
            this.connectionInfo = connectionInfo;
            this.handler = handler;

            this.requestType = MapOneSocketRequest2RequestType(request);

        }

        private static RequestType MapOneSocketRequest2RequestType(OneSocketRequestInfo request)
        {

            Type t = Type.GetType(request.Type);

            return requestMap[t.Name];

        }
                              
        public override string Instance
        {
            get { return this.request.InstanceName; }
        }

        public override RequestType RequestType
        {
            get { return this.requestType; }
        }

        public override int UserId
        {
            get { return -1; } // No UserId in QuareVex result APIs.
        }

        public override string UserName
        {
            get { return string.Empty; } // No UserName in QuareVex result APIs.
        }

        public override void Execute()
        {
            object result = null;
            Exception resultException = null;
            try
            {
                
                this.StartExecution = System.DateTime.Now;
                result = Type.GetType(this.request.Type).InvokeMember(
                      this.request.MethodName,
                      BindingFlags.Public | BindingFlags.Instance | BindingFlags.InvokeMethod | BindingFlags.FlattenHierarchy,
                      null,
                      this.handler,
                      this.request.Arguments,
                      System.Globalization.CultureInfo.InvariantCulture
                );
                
            }
            catch (TargetInvocationException tex)
            {
                
                resultException = tex.InnerException;
                ThrottlingManager.WriteAll(Level.FullDebug, "Request.Execute + Ex: " + resultException);
                
            }
            catch (Exception ex)
            {
                resultException = ex;
                ThrottlingManager.WriteAll(Level.FullDebug, "Request.Execute + Ex: " + resultException);
            }
            finally
            {
                listener.SendSyncResponse(this.request, this.connectionInfo, result, resultException);
                this.EndExecution = System.DateTime.Now;
            }
        }

#if CODE_ANALYSIS
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
#endif
        protected override void InvokeCallback(object result, Exception resultException)
        {
            try
            {
                listener.SendSyncResponse(this.request, this.connectionInfo, result, resultException);
            }
            catch (Exception ex)
            {
                ThrottlingManager.WriteAll(Level.FullDebug, "GenericRequest.InvokeCallback + Ex: " + ex);
            }
            
        }

    }
}
