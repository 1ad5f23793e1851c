/*
 * Carries a chain of callback targets ("stones") as a serializable stack of RemoteInvocation
 * entries, so it can be sent to another process and used there to call back. A stone is either
 * well-known, reached by component ID and URL, or local, built from a delegate on a
 * OneSocketRemoteObject in this process. Constructors and AddStone push stones. The CallBack and
 * Begin methods clone the stack, take the top entry, and pass that entry a new handler over the
 * rest, so the callee can continue the chain while this handler's own stack is left as it was.
 * GetBytes and GetInstance turn a handler into bytes and back with BinaryFormatter.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;

using Dortarix.QuareVex.General.OneSocket;
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Network;
using System.Net.Sockets;

namespace Dortarix.QuareVex.General.Remoting
{
    [Serializable]
    public class RemoteCallBackHandler : IDisposable
    {
        /// <summary>
        /// Holds RemoteInvocation entries. The top entry is the next callback target.
        /// </summary>
        readonly Stack _stack;
        /// <summary>
        /// Not serialized. After deserialization it is null again and is filled on the next read of
        /// LocalIPs or LocalHostsAndIPs.
        /// </summary>
        [NonSerialized]
        string[] localHostsAndIPs = null;
        /// <summary>
        /// Wraps the given stack as it is, without copying it. The invocation methods use this to
        /// hand the remaining stack of a clone to the callee.
        /// </summary>
        internal RemoteCallBackHandler(Stack stack)
        {
            _stack = stack;
        }

        public RemoteCallBackHandler()
        {
            _stack = new Stack(1);
        }
        public RemoteCallBackHandler(LocalStackedHandler localHandler, int componentID, Type classToProxy, string url)
            : this()
        {
            AddStone(localHandler, componentID, classToProxy, url);
        }
        /// <summary>
        /// Uses the defaults canSendToOther true and a 30000 ms timeout.
        /// </summary>
        public RemoteCallBackHandler(LocalHandler localHandler, int componentID, Type classToProxy, string url)
            : this(localHandler, componentID, classToProxy, url, true, 30000)
        {
        }

        public RemoteCallBackHandler(LocalHandler localHandler, int componentID, Type classToProxy, string url, bool canSendToOther, int timeout)
            : this()
        {
            AddStone(localHandler, componentID, classToProxy, url, canSendToOther, timeout);
        }
        public RemoteCallBackHandler(NotifierServiceEventHandler localHandler, int componentID, Type classToProxy, string url)
            : this()
        {
            AddStone(localHandler, componentID, classToProxy, url);
        }

        public RemoteCallBackHandler(NotifierServiceEventStackedHandler localHandler, int componentID, Type classToProxy, string url)
            : this()
        {
            AddStone(localHandler, componentID, classToProxy, url);
        }
        /// <summary>
        /// Use This Constructor to create a RemoteCallBackHandler to send to a client 
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(LocalStackedHandler localHandler)
            : this()
        {
            // The delegate that is pushed is the wrapper's CallBackFunction, not the caller's
            // handler. Validate checks that delegate's target.
            LocalStackedHandler lh = new LocalStackedHandler(new CallBackWrapper(localHandler).CallBackFunction);
            AddStone(lh);
        }
        /// <summary>
        /// Use this Constructor to create a RemoteCallBackHandle to send to a client
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(LocalHandler localHandler)
            : this()
        {
            LocalHandler lh = new LocalHandler(new CallBackWrapper(localHandler).CallBackFunction);
            AddStone(lh);
        }
        /// <summary>
        /// Use This Constructor to create a RemoteCallBackHandler (no stack) to send to a client
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(LocalStackedHandler localHandler, bool singleInvocation)
            : this()
        {
            LocalStackedHandler lh = new LocalStackedHandler(new CallBackWrapper(localHandler, singleInvocation).CallBackFunction);
            AddStone(lh);
        }

        /// <summary>
        /// Use This Constructor to create a RemoteCallBackHandler (no stack) to send to a client
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(LocalHandler localHandler, bool singleInvocation)
            : this()
        {
            LocalHandler lh = new LocalHandler(new CallBackWrapper(localHandler, singleInvocation).CallBackFunction);
            AddStone(lh);
        }


        /// <summary>
        /// Use This Constructor to create a RemoteCallBackHandler to send to a client 
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(NotifierServiceEventHandler localHandler)
            : this()
        {
            NotifierServiceEventHandler lh = new NotifierServiceEventHandler(new NotifierServiceEventWrapper(localHandler).LocallyHandleNotificationArrived);
            AddStone(lh);
        }

        /// <summary>
        /// Use This Constructor to create a RemoteCallBackHandler to send to a client 
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public RemoteCallBackHandler(NotifierServiceEventStackedHandler localHandler)
            : this()
        {
            NotifierServiceEventStackedHandler lh = new NotifierServiceEventStackedHandler(new NotifierServiceEventWrapper(localHandler).LocallyStackedNotificationArrived);
            AddStone(lh);
        }

        /// <summary>
        /// Use This Method to clone an existing one
        /// </summary>
        public RemoteCallBackHandler Clone()
        {
            // Stack.Clone is shallow. The clone has its own stack order, but it shares the
            // RemoteInvocation entries, so disposing either handler disposes the same remote
            // objects.
            return new RemoteCallBackHandler((Stack)this.Stack.Clone());
        }

        /// <summary>
        /// Check for local stones. The delegate must be non-null, have no target or a
        /// OneSocketRemoteObject target, and be single-cast. The null check comes first because the
        /// later checks dereference the delegate.
        /// </summary>
        static void Validate(Delegate dlg)
        {
            if (dlg == null)
            {
                throw new ArgumentNullException("dlg", "Cannot be null");
            }
            if (dlg.Target != null && !(dlg.Target is OneSocketRemoteObject))
            {
                throw new Exception("Target is not OneSocketRemoteObject");
            }
            Delegate[] invocationList = dlg.GetInvocationList();
            if (invocationList.Length > 1)
            {
                throw new Exception("MulticastDelegate not allowed");
            }
        }

        /// <summary>
        /// Check for well-known stones. Only the type and the delegate are required. url is
        /// accepted but not checked, and the delegate's target may be of any type.
        /// </summary>
        protected static void Validate(Delegate dlg, Type classToProxy, string url)
        {
            if (null == classToProxy)
            {
                throw new ArgumentNullException("classToProxy");
            }
            if (dlg == null)
            {
                throw new ArgumentNullException("dlg");
            }            

            Delegate[] invocationList = dlg.GetInvocationList();
            if (invocationList.Length > 1)
            {
                throw new Exception("MulticastDelegate not allowed");
            }
        }

        protected virtual void AddStone(Delegate localHandler, int componentID, Type classToProxy, string url)
        {
            AddStone(localHandler, componentID, classToProxy, url, true, 30000);
        }

        protected virtual void AddStone(Delegate localHandler, int componentID, Type classToProxy, string url, bool canSendToOther, int timeout)
        {
            Validate(localHandler, classToProxy, url);
            // The handler's parameter count is stored and later decides which arguments are sent.
            // With 3 parameters the call sends source, state and result, with 4 it also sends the
            // handler, and with any other count it sends only source and result.
            int paramCount = localHandler.Method.GetParameters().Length;
            RemoteInvocation rInvoke =
                new RemoteInvocation(url, localHandler.Method.Name, componentID, classToProxy, paramCount, canSendToOther, timeout);
            // The newest stone becomes the top, so stones are called in reverse order of adding.
            Stack.Push(rInvoke);
        }

        void AddStone(Delegate localHandler)
        {
            Validate(localHandler);
            int paramCount = localHandler.Method.GetParameters().Length;
            // The local form records this process's connection identifier and listener endpoint,
            // so the remote side can route the call back here.
            RemoteInvocation rInvoke =
                new RemoteInvocation(localHandler, paramCount);
            Stack.Push(rInvoke);
        }

        string[] LocalIPs
        {
            get
            {
                if (localHostsAndIPs == null)
                {
                    localHostsAndIPs = NetworkHelper.getLocalIPs();
                }
                return localHostsAndIPs;
            }
        }

        string[] LocalHostsAndIPs
        {
            get
            {
                if (localHostsAndIPs == null)
                {
                    localHostsAndIPs = NetworkHelper.getLocalHostsAndIPs();
                }
                return localHostsAndIPs;
            }
        }

        public void AddStone(LocalHandler localHandler, int componentID, Type classToProxy, string url)
        {
            AddStone((Delegate)localHandler, componentID, classToProxy, url);
        }

        public void AddStone(LocalStackedHandler localHandler, int componentID, Type classToProxy, string url)
        {
            AddStone((Delegate)localHandler, componentID, classToProxy, url);
        }
        public void AddStone(NotifierServiceEventStackedHandler localHandler, int componentID, Type classToProxy, string url)
        {
            AddStone((Delegate)localHandler, componentID, classToProxy, url);
        }
        public void AddStone(LocalHandler localHandler)
        {
            AddStone((Delegate)localHandler);
        }
        public void AddStone(LocalStackedHandler localHandler)
        {
            AddStone((Delegate)localHandler);
        }

        /// <summary>
        /// Use This method to Add a RemoteCallBackHandler to send to a client 
        /// Careful it must be a local handler
        /// </summary>
        /// <param name="localHandler"></param>
        public void AddStone(NotifierServiceEventStackedHandler localHandler)
        {
            // Wraps the handler just as the matching constructor does, then pushes it as a local
            // stone.
            NotifierServiceEventStackedHandler lh =
            new NotifierServiceEventStackedHandler(new NotifierServiceEventWrapper(localHandler).LocallyStackedNotificationArrived);

            AddStone((Delegate)lh);
        }

        public void PopStone()
        {
            // Popping an empty stack throws InvalidOperationException. The popped stone is
            // disposed, which releases its registered remote object.
            RemoteInvocation item = Stack.Pop() as RemoteInvocation;
            if (item != null)
            {
                item.Dispose();
            }
        }

        public IAsyncResult BeginCallBackFunction(object source, object state1, ICallBackResult result, AsyncCallback callback, object state2)
        {
            return BeginCallBackFunction(source, state1, result, true, callback, state2, 30000);
        }

        /// <summary>
        /// The top stone is invoked with a handler over the rest of a cloned stack. With stack [A
        /// top, B], pop true calls A with a handler over [B], and pop false calls A with a handler
        /// over [A, B]. In both cases this handler still holds [A, B]. An empty stack returns null.
        /// RemoteInvocation.BeginCallBack returns null, so completion is reported only through
        /// callback.
        /// </summary>
        public virtual IAsyncResult BeginCallBackFunction(object source, object state1, ICallBackResult result, bool pop, AsyncCallback callback, object state2, int timeout = 30000)
        {
            IAsyncResult asyncResult = null;

            if (Stack != null && Stack.Count > 0)
            {
                Stack localStack = (Stack)this.Stack.Clone();
                RemoteInvocation rInvoke = pop ? (RemoteInvocation)localStack.Pop() : (RemoteInvocation)localStack.Peek();
                asyncResult = rInvoke.BeginCallBack(source, state1, result, new RemoteCallBackHandler(localStack), callback, state2, timeout);
            }
            return asyncResult;
        }
        public void EndCallBackFunction(IAsyncResult ar)
        {
            // Does nothing for a null result. Otherwise it rethrows the remote exception or raises
            // TimeoutException.
            RemoteInvocation.EndCallBack(ar);
        }

        public IAsyncResult BeginCallBackEvent(object source, NotifierServiceEventArgs evt, AsyncCallback callback, object state)
        {
            return BeginCallBackEvent(source, evt, true, callback, state);
        }

        /// <summary>
        /// Unlike BeginCallBackFunction, an empty stack throws here instead of returning null.
        /// </summary>
        protected virtual IAsyncResult BeginCallBackEvent(object source, NotifierServiceEventArgs evt, bool pop, AsyncCallback callback, object state)
        {
            IAsyncResult asyncResult = null;

            if (Stack != null && Stack.Count > 0)
            {
                Stack localStack = (Stack)this.Stack.Clone();
                RemoteInvocation rInvoke = pop ? (RemoteInvocation)localStack.Pop() : (RemoteInvocation)localStack.Peek();
                asyncResult = rInvoke.BeginCallBackEvent(source, evt, new RemoteCallBackHandler(localStack), callback, state);
            }
            else
            {
                throw new Exception("No callbacks in the stack.");
            }
            return asyncResult;
        }

        public virtual void EndCallBackEvent(IAsyncResult ar)
        {
            RemoteInvocation.EndCallBackEvent(ar);

        }

        /// <summary>
        /// Use This Method to effectivly Execute the Periodic callback
        /// Caution The Execption thrown is the one Produced by the Remote
        /// </summary>
        /// <param name="source"></param>
        /// <param name="state"></param>
        /// <param name="result"></param>
        /// <param name="pop"></param>
        public void CallBackFunction(object source, object state, ICallBackResult result, bool pop)
        {
            CallBackFunction(source, state, result, pop, 30000);
        }

        /// <summary>
        /// Blocks for up to timeout milliseconds. An empty stack returns silently. Errors from the
        /// send or the remote side propagate to the caller.
        /// </summary>
        public void CallBackFunction(object source, object state, ICallBackResult result, bool pop, int timeout)
        {
            if (Stack != null && Stack.Count > 0)
            {
                Stack localStack = (Stack)this.Stack.Clone();
                RemoteInvocation rInvoke = pop ? (RemoteInvocation)localStack.Pop() : (RemoteInvocation)localStack.Peek();
                rInvoke.CallBack(source, state, result, new RemoteCallBackHandler(localStack), timeout);
            }
        }

        public byte[] GetBytes()
        {
            // TypesWhenNeeded and Simple make the serializer omit type names it does not need and
            // the assembly version, which makes the output smaller.
            IFormatter formatter = new BinaryFormatter();
            ((BinaryFormatter)formatter).TypeFormat = FormatterTypeStyle.TypesWhenNeeded;
            ((BinaryFormatter)formatter).AssemblyFormat = FormatterAssemblyStyle.Simple;
            MemoryStream memStream = new MemoryStream();
            //serialize the object 
            formatter.Serialize(memStream,
                                this);
            // MemoryStream.ToArray still works after Close, so the bytes can be read here.
            memStream.Close();

            return memStream.ToArray();
        }

        public bool Empty
        {
            get
            {
                return Stack == null || Stack.Count <= 0;
            }
        }

        public bool IsWellknown
        {
            get
            {
                // Looks only at the top stone, which is the next one to be called.
                return (!Empty && ((RemoteInvocation)Stack.Peek()).IsWellknown);
            }
        }

        public Stack Stack
        {
            get
            {
                return _stack;
            }
        }
        public bool IsLoopback
        {
            get
            {
                try
                {
                    if (!Empty)
                    {
                        string url = ((RemoteInvocation)Stack.Peek()).URL;
                        if (!string.IsNullOrEmpty(url))
                        {
                            // A malformed URL makes the Uri constructor throw. The catch below
                            // logs the error and rethrows it.
                            Uri uri = new Uri(url);
                            string host = uri.DnsSafeHost;
                            host = host.NormalizeIP();
                            System.Net.IPAddress address;
                            // An IP literal is matched against the local IP list, and a host name
                            // is matched against the list of local names and IPs.
                            if (IPAddress.TryParse(host, out address))
                            {
                                return LocalIPs.Contains(host);
                            }
                            else
                            {
                                return this.LocalHostsAndIPs.Contains(host);
                            }
                        }
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    EventViewer.WriteEntry("QuareVex(RemoteCallBackHandler)", "Exception:" + Environment.NewLine + ex.ToString() + Environment.NewLine + this.ToString(), EventLogEntryType.Error);
                    // A bare throw keeps the original stack trace after logging.
                    throw;
                }
            }
        }

        public virtual string ObjectURI
        {
            get
            {
                if (!Empty)
                {
                    // A well-known stone gives its URL, and a local stone gives its connection ID.
                    return ((RemoteInvocation)Stack.Peek()).ObjectURI;
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        public static RemoteCallBackHandler GetInstance(byte[] binary)
        {
            // Both null and an empty array give null. Any other input must deserialize to a
            // RemoteCallBackHandler, or the cast throws.
            if (binary == null) { return null; }
            if (binary.Length != 0)
            {
                IFormatter formatter = new BinaryFormatter();
                MemoryStream memStream = new MemoryStream(binary, false);
                object value = formatter.Deserialize(memStream);
                memStream.Close();
                return (RemoteCallBackHandler)value;
            }
            else
            {
                return null;
            }
        }

        public void Dispose()
        {
            // Disposes every stone but leaves them on the stack. Clones share these entries.
            foreach (object o in Stack)
            {
                ((RemoteInvocation)o).Dispose();
            }
        }

        public override string ToString()
        {
            var sb = new StringBuilder();

            int pos = 0;
            // Stack.ToArray lists entries in pop order, so POS:0 is the next stone to be called.
            foreach (RemoteInvocation o in Stack.ToArray().Cast<RemoteInvocation>())
            {
                sb.Append("POS:" + pos++ + " ELEM:" + o);
            }

            return sb.ToString();
        }

    }
}
