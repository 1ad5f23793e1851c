using System;
using System.Collections.Concurrent;
using System.Threading;
using Dortarix.Tools.Trace;


namespace Dortarix.QuareVex.General.Throttling
{
	/// <summary>
	/// Base class for implementations of IRequest that may want to define its own
	/// logic for Execute while reusing the rest of the code.
	/// 
	/// It invokes a callback received in the constructor.
	/// </summary>
	public abstract class BaseRequest : IRequest
	{
		private Action<IRequest, object, Exception> callbackAction;
		/// <summary>
		/// Shared counter across all requests; Interlocked keeps ids unique across threads.
		/// </summary>
		private static long id;

		public abstract string Instance { get; }
		public abstract int UserId { get; }
		public abstract string UserName { get; }

		public long Id { get; private set; }
		public int RequestTimeout { get; private set; }
		public DateTime CreationDate { get; private set; }
		public DateTime StartExecution { get; protected set; }
		public DateTime EndExecution { get; protected set; }

		public TimeSpan ExecutionTime { get { return EndExecution - StartExecution; } }
		public abstract void Execute();
		public abstract RequestType RequestType { get; }

		/// <summary>
		/// Gates are stacked as a request passes through them and popped in reverse order; popping
		/// an empty stack returns null.
		/// </summary>
		private ConcurrentStack<IThrottlingGate> gateStack = new ConcurrentStack<IThrottlingGate>();
		
		/// <summary>
		/// Creates a basic IRequest for use on gate for the throttling manager. Defines a callback action
		/// that can be used to notify the creator about the result (or exception) of the request.
		/// </summary>
		/// <param name="requestTimeout">Max wait time for this request, in milliseconds</param>
		/// <param name="callbackAction">An action of the form Action&lt;IRequest, object, Exception&gt; that will be invoked
		/// after this request is completed.</param>
		protected BaseRequest(int requestTimeout, Action<IRequest, object, Exception> callbackAction)
		{
			this.Id = Interlocked.Increment(ref id);
			this.CreationDate = DateTime.Now;
			this.RequestTimeout = requestTimeout;
			this.callbackAction = callbackAction;
		}

		/// <summary>
		/// Default implementation of InvokeCallback that is used when the result of a request is an exception.
		/// </summary>
		public void InvokeCallback(Exception resultException)
		{
			InvokeCallback(null, resultException);
		}

		/// <summary>
		/// General implementation of InvokeCallback that maybe overriden by another Invoke. 
		/// 
		/// It swallows the exceptions thrown by the handlers
		/// to protect the Throttling Manager
		/// </summary>
		/// <param name="result">The result of the of the request if successful</param>
		/// <param name="resultException">The exception that occured during the execution
		/// or null for a successful request</param>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
		protected virtual void InvokeCallback(object result, Exception resultException)
		{
			// Any exception from the callback is logged and swallowed, so a faulty handler cannot
			// stop the throttling manager's processing.
			try
			{
				if (callbackAction != null)
				{
					callbackAction(this, result, resultException);
				}
			}
			catch (Exception e)
			{
				ThrottlingManager.WriteAll(Level.warning, "GenericRequest.InvokeCallback + Ex: " + e);
			}
		}

		public void PushGate(IThrottlingGate gate)
		{
			gateStack.Push(gate);
		}

		public IThrottlingGate PopGate()
		{
			IThrottlingGate gate;
			gateStack.TryPop(out gate);
			return gate;
		}
	}
}
