using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Xml.XPath;

using Dortarix.Tools;
using Dortarix.Tools.Remoting;
using Dortarix.Tools.Trace;

using Dortarix.QuareVex.General.Trace;

namespace Dortarix.QuareVex.General
{
	/// <summary>
	/// EventSorter, Class that solves the sequence problem in a notification service client.
	/// </summary>
	public class EventSorter : IDisposable
	{
		/// <summary>
		/// Receives the parameterless Dispatcher as an Action. Each call must eventually run it
		/// once per queued event, or that event stays in asyncDispatcherQueue.
		/// </summary>
		public delegate void FireAndForgetDelegate(Delegate d, params object[] args);

		private class AsyncDispatcherArgs
		{
			public object Sender { get; set; }
			public NotifierServiceEventArgs Event { get; set; }
			public string Instance { get; set; }
		}

		private TraceClientBase _tracer;

		private Entity _entity;
		private INotifierService notifierService;
		private string _currentInstance;

		// CallBacks.
		private Dictionary<int, Subscription> _eventsCB = new Dictionary<int, Subscription>();
		// Sequencies.
		private ComplexTable<int, int, PendingNotification> _sequencers = new ComplexTable<int, int, PendingNotification>();
		// Last dispatched number for each sequencer ID.
		private Dictionary<int, int> _lastSequencerNumber = new Dictionary<int, int>();
		// Timers for lost events.
		private Dictionary<int, TimerNotification> _lostSequencersTimers = new Dictionary<int, TimerNotification>();

		private readonly object _dispatchMutex = new object();
		/// <summary>
		/// How long a sequence with a missing event waits before the timer forces out the held
		/// events. The timer keeps repeating at this period until it is stopped.
		/// </summary>
		private readonly TimeSpan EVENT_WAIT_TIMEOUT = TimeSpan.FromSeconds(5);

		/// <summary>
		/// Identify the event types that will be the first in a sequencer. If this is specified, the sorter will only consider 
		/// those events to start a new sequence, ignoring all other events received before them.
		/// </summary>
		private List<int> _firstExpectedEventType;

		/// <summary>
		/// Queue of Dispatcher tasks that are waiting for execution.
		/// </summary>
		private ConcurrentQueue<AsyncDispatcherArgs> asyncDispatcherQueue = new ConcurrentQueue<AsyncDispatcherArgs>();

		/// <summary>
		/// Allows to run a this.Dispatcher() method that removes an element from asyncDispatcherQueue 
		/// </summary>
		private FireAndForgetDelegate fireAndForgetDelegate;

		/// <summary>
		/// Simple constructor for this class. 
		/// </summary>
		/// <param name="entity">The notification entity that will be used. No event handler will be added until the RegisterEntity 
		/// is called. This allows the developer to add event handlers before (AddNotificationHandler) and/or after (AddNotifierServiceEventHandler)
		/// using this class.</param>
		/// <param name="tracer">A tracer object for keeping a log of the sorter.</param>
		public EventSorter(Entity entity, TraceClientBase tracer)
			: this(entity, tracer, AsyncHelper.FireAndForget) {
		}

		/// <summary>
		/// Simple constructor for this class, allowing the definition of the type of the first expected event. 
		/// </summary>
		/// <param name="entity">The notification entity that will be used. No event handler will be added until the RegisterEntity 
		/// is called. This allows the developer to add event handlers before (AddNotificationHandler) and/or after (AddNotifierServiceEventHandler)
		/// using this class.</param>
		/// <param name="tracer">A tracer object for keeping a log of the sorter.</param>
		/// <param name="firstExpectedEventType">Type of the event that will be the first in the sequence. Only events of this 
		/// type will be handled as the first in a sequences. All other elements belonging to the same sequence but arriving earlier 
		/// will be ignored. Useful for cases where the sequence will not start with the number one.</param>
		public EventSorter(Entity entity, TraceClientBase tracer, int firstExpectedEventType)
			: this(entity, tracer, AsyncHelper.FireAndForget, new int[] { firstExpectedEventType }) {
		}

		/// <summary>
		/// Simple constructor for this class, allowing the definition of the type of the first expected event. 
		/// </summary>
		/// <param name="entity">The notification entity that will be used. No event handler will be added until the RegisterEntity 
		/// is called. This allows the developer to add event handlers before (AddNotificationHandler) and/or after (AddNotifierServiceEventHandler)
		/// using this class.</param>
		/// <param name="tracer">A tracer object for keeping a log of the sorter.</param>
		/// <param name="fireAndForgetDelegate">Delegate to process the queue of dispatched events.</param>
		/// <param name="firstExpectedEventType">Type of the event that will be the first in the sequence. Only events of this 
		/// type will be handled as the first in a sequences. All other elements belonging to the same sequence but arriving earlier 
		/// will be ignored. Useful for cases where the sequence will not start with the number one.</param>
		public EventSorter(Entity entity, TraceClientBase tracer, FireAndForgetDelegate fireAndForgetDelegate, int[] firstExpectedEventType)
			: this(entity, tracer, fireAndForgetDelegate) {
			// Copies the given types. Any event of one of these types is accepted as the start of
			// a new sequence, whatever its sequence number.
			_firstExpectedEventType = new List<int>(firstExpectedEventType);
		}

		/// <summary>
		/// Simple constructor for this class, allowing the definition of a delegate to 
		/// process the elements of asyncDispatcherQueue.
		/// </summary>
		/// <param name="entity">The notification entity that will be used. No event handler will be added until the RegisterEntity 
		/// is called. This allows the developer to add event handlers before (AddNotificationHandler) and/or after (AddNotifierServiceEventHandler)
		/// using this class.</param>
		/// <param name="tracer">A tracer object for keeping a log of the sorter.</param>
		/// <param name="fireAndForgetDelegate">Delegate to process the queue of dispatched events.</param>
		public EventSorter(Entity entity, TraceClientBase tracer, FireAndForgetDelegate fireAndForgetDelegate) {
			_entity = entity;
			_tracer = tracer;
			_firstExpectedEventType = null;
			this.fireAndForgetDelegate = fireAndForgetDelegate;

			// Trace already checks _tracer for null, so this guard only skips building the
			// message.
			if (tracer != null)
				Trace(Dortarix.Tools.Trace.Level.VERBOSE, "[EventSorter] -> NEW EventSorter!");
		}

		/// <summary>
		/// Destructor, releases the notifier service and clears the internal structures.
		/// </summary>
		public void Dispose() {
			// Runs under the dispatch lock so that a timer callback or dispatcher in progress does
			// not see the tables half cleared.
			lock (_dispatchMutex) {
				if (_entity != null && notifierService != null) {
					try {
						// Set the context again (possibly set to null by now).
						HostingHelper.SetInstanceContext(_currentInstance);
						// Unregister so the notification service and the entity will be "disconnected".
						_entity.UnregisterEntity(notifierService, true);
					}
					// Ignore any exceptions in this method.
					catch { }
					finally {
						// Set the entity and the service to null.
						_entity = null;
						notifierService = null;
					}
				}

				// Stop all timers if any.
				if (_lostSequencersTimers != null && _lostSequencersTimers.Count > 0)
					foreach (TimerNotification akv in _lostSequencersTimers.Values)
						akv.StopTimer();

				// Clear all the structures.
				if (_eventsCB != null) {
					_eventsCB.Clear();
					_eventsCB = null;
				}
				if (_lastSequencerNumber != null) {
					_lastSequencerNumber.Clear();
					_lastSequencerNumber = null;
				}
				if (_lostSequencersTimers != null) {
					_lostSequencersTimers.Clear();
					_lostSequencersTimers = null;
				}

				if (_sequencers != null) {
					_sequencers.Clear();
					_sequencers = null;
				}

				// After this, every Trace call does nothing, including those from handlers still
				// running.
				_tracer = null;
			}
		}

		/// <summary>
		/// Tracing failures are swallowed so that logging can never break dispatching.
		/// </summary>
		private void Trace(Dortarix.Tools.Trace.Level level, params string[] message) {
			if (_tracer != null) {
				try {
					_tracer.WriteAll(level, message);
				}
				catch { }
			}
		}

		/// <summary>
		/// Sets the tracer.
		/// </summary>
		/// <param name="tracer">Tracer.</param>
		public void SetTracer(TraceClient tracer) {
			_tracer = tracer;
		}

		/// <summary>
		/// This method will eliminate one sequencer, putting down its structures from memory.
		/// </summary>
		/// <param name="sequencerID">SequencerID of the sequence to stop.</param>
		public void TerminateSequencer(int sequencerID)
		{
			// An event that arrives after this point meets no last-known number. It is then
			// treated by the first-event rules again.
			Trace(Dortarix.Tools.Trace.Level.INFO, "[EventSorter] ", "TerminateSequencer ", "SEQ:", sequencerID.ToString());

			lock (_dispatchMutex) {
				// A sequencer, well, exists!!! lets get rid of the timer event.
				if (_lostSequencersTimers.ContainsKey(sequencerID)) {
					// The events still held for this sequence go with their timer, so a new
					// sequence under the same ID does not receive them.
					_lostSequencersTimers[sequencerID].StopTimer();
					_lostSequencersTimers.Remove(sequencerID);
				}
				_sequencers.Remove(sequencerID);
				if (_lastSequencerNumber.ContainsKey(sequencerID)) {
					Trace(Dortarix.Tools.Trace.Level.VERBOSE, "[EventSorter] ", "... Erasing ", "SEQ:", sequencerID.ToString(), "...");
					_lastSequencerNumber.Remove(sequencerID);
				}
			}
		}

		/// <summary>
		/// Adds a handler to an event type.
		/// </summary>
		/// <param name="handler">The handler to be invoked.</param>
		/// <param name="eventType">Type of the event that matters.</param>
		public void AddNotificationHandler(NotifierServiceEventHandler handler, int eventType) {
			AddNotificationHandler(handler, eventType, null);
		}

		/// <summary>
		/// Adds a handler to an event type.
		/// </summary>
		/// <param name="handler">The handler to be invoked.</param>
		/// <param name="eventType">Type of the event that matters.</param>
		/// <param name="context">Context for filtering.</param>
		public void AddNotificationHandler(NotifierServiceEventHandler handler, int eventType, string context) {
			// Only the first handler for an event type is kept, and later calls for the same type
			// are silently ignored. Handlers added after RegisterEntity are never subscribed on
			// the notifier.
			if (handler != null && !_eventsCB.ContainsKey(eventType))
				_eventsCB.Add(eventType, new Subscription(eventType, handler, context));
		}

		/// <summary>
		/// Registers the EventSorter's handler inside the notifier service.
		/// </summary>
		/// <param name="notifier">The service to register to.</param>
		/// <param name="timeout"><see cref="TimeSpan"/> representing the wait timeout for the notifier service.</param>
		/// <remarks>
		/// Any registered notification handler in <see cref="AddNotificationHandler()"/> 
		/// will be registered inside the notifier service client. The sorter will keep the reference of the notifier service 
		/// object for deregistration and for posterious notifications. One sorter should only handle one event source, in case 
		/// of logical source separation should be used different sorters.
		/// </remarks>
		public void RegisterEntity(INotifierService notifier, TimeSpan timeout) {
			// The sorter keeps only one notifier reference, so calling this again replaces the
			// service that Dispose will unregister.
			if (_entity != null && notifier != null) {
				notifierService = notifier;
				// Keep track of the context.
				_currentInstance = HostingHelper.GetInstanceFromContext();

				// Register the event sorter with the entity 
				try {
					// Every subscription is routed to OnAnyNotification, not to its own handler.
					// This way each event passes through the ordering logic first.
					foreach (int eventType in _eventsCB.Keys) {
						Subscription s = _eventsCB[eventType];
						_entity.AddNotifierServiceEventHandler(new Remoting.RemoteCallBackHandler(OnAnyNotification),
															   eventType, s.Context);
						Trace(Dortarix.Tools.Trace.Level.VERBOSE, "[EventSorter] Added notification for event ", eventType.ToString());
					}
					// With no handlers, the entity is never registered and no events arrive at
					// all.
					if (_eventsCB.Keys.Count > 0)
						_entity.RegisterEntity(notifier, timeout, false);
					else
						Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] Entity was not registered. No notifications were found");
				}
				catch (Exception e) {
					Trace(Dortarix.Tools.Trace.Level.ERROR, "[EventSorter] Unable to register all notifications. ", e.ToString());
				}
			}
			else
				Trace(Dortarix.Tools.Trace.Level.ERROR, "[EventSorter] NULL entity. No events were registered!");
		}

		/// <summary>
		/// Raised for every single notification send by the notification service to the client (that is, this class).
		/// </summary>
		/// <param name="sender">The object sending the notification.</param>
		/// <param name="e">The notification arguments.</param>
		public void OnAnyNotification(object sender, NotifierServiceEventArgs e) {
			Trace(Dortarix.Tools.Trace.Level.INFO,
				  "[EventSorter] ", "Notification arrived. ",
				  "EVT:", e.EventType.ToString(), ", ",
				  "SEQ:", e.SequenceID.ToString(), ", ",
				  "SN:", e.SequenceNumber.ToString(), ", ",
				  "EVTC:", e.EventContext == null ? "NULL" : e.EventContext[0], ", ",
				  "TotalWaitTime:", e.TripTime.TotalMilliseconds.ToString());

			// After Dispose, _eventsCB is null, so late notifications are logged and dropped.
			if (_eventsCB != null && _eventsCB.ContainsKey(e.EventType)) {
				AsyncDispatcher(sender, e);
			}
			else
				Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] This notification (",
					  "EVT:", e.EventType.ToString(), ") shouldn't be received! Ignored.");
		}

		/// <summary>
		/// Runs the batch in order outside the lock, then checks whether the next number arrived
		/// while the handlers ran. If it did, that event is taken out and dispatched on this same
		/// thread, which continues the chain.
		/// </summary>
		private void SendEvent(IEnumerable<PendingNotification> workUnit) {
			PendingNotification lastItem = null;
			foreach (var pending in workUnit) {
				SendEvent(pending.Sender, pending.EventArgs);
				lastItem = pending;
			}

			if (lastItem != null) {
				// Check if there's another event to send by the end of this sequence.
				lock (_dispatchMutex) {
					if (_sequencers != null) {
						lastItem = _sequencers.GetObject(lastItem.EventArgs.SequenceID, lastItem.EventArgs.SequenceNumber + 1);
						if (lastItem != null) {
							Trace(Dortarix.Tools.Trace.Level.INFO, "[EventSorter] More events ready to send! ",
								  "SEQ:", lastItem.EventArgs.SequenceID.ToString(), ", ",
								  "SN:", lastItem.EventArgs.SequenceNumber.ToString(), ".");
							_sequencers.Remove(lastItem.EventArgs.SequenceID, lastItem.EventArgs.SequenceNumber);
						}
					}
				}
				// Passing a null instance keeps the hosting context already set on this thread.
				if (lastItem != null)
					Dispatcher(lastItem.Sender, lastItem.EventArgs, null);
			}
		}

		/// <summary>
		/// Handler exceptions are logged and do not stop the batch. The last number advances only
		/// after the handler returns.
		/// </summary>
		private void SendEvent(object sender, NotifierServiceEventArgs e) {
			Subscription sb = null;

			lock (_dispatchMutex) {
				// Send the event to the first set callback.
				if (_eventsCB.ContainsKey(e.EventType))
					sb = _eventsCB[e.EventType];
			}

			if (sb != null && sb.Handler != null) {
				Trace(Dortarix.Tools.Trace.Level.VERBOSE,
					  "[EventSorter] Dispatching message. ",
					  "EVT:", e.EventType.ToString(), ", ",
					  "EVTC:", e.EventContext == null ? "NULL" : e.EventContext[0], ", ",
					  "SEQ:", e.SequenceID.ToString(), ", ",
					  "SN:", e.SequenceNumber.ToString(), ".");
			}
			else {
				Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] This notification doesn't have an handler! Ignored.");
				return;
			}

			try {
				sb.Handler(sender, e);
			} catch (Exception ex) {
				Trace(Dortarix.Tools.Trace.Level.ERROR, "[EventSorter] Exception while invoking handler. Ex: ", ex.ToString());
			}

			Trace(Dortarix.Tools.Trace.Level.VERBOSE, "[EventSorter] Dispatched message. ",
				  "SEQ:", e.SequenceID.ToString(), ", ",
				  "SN:", e.SequenceNumber.ToString(), ", ",
				  "TotalWaitTime:", e.TripTime.TotalMilliseconds.ToString(), ".");

			// Keep track of the last sequence number for cross event sequence checking.
			if (e.SequenceID >= 0)
				UpdateLastSequenceNumber(e);

		}

		private void UpdateLastSequenceNumber(NotifierServiceEventArgs e) {
			UpdateLastSequenceNumber(e.SequenceID, e.SequenceNumber);
		}

		private void UpdateLastSequenceNumber(int sequenceID, int sequenceNumber) {
			lock (_dispatchMutex) {
				if (_lastSequencerNumber != null) {
					if (_lastSequencerNumber.ContainsKey(sequenceID))
						_lastSequencerNumber[sequenceID] = sequenceNumber;
					else
						_lastSequencerNumber.Add(sequenceID, sequenceNumber);
				}
			}
		}

		/// <summary>
		/// The hosting instance is captured on the receiving thread so the worker can restore it.
		/// Each fire-and-forget call dequeues exactly one item, in queue order rather than in the
		/// order the calls run.
		/// </summary>
		private void AsyncDispatcher(object sender, NotifierServiceEventArgs e) {
			asyncDispatcherQueue.Enqueue(new AsyncDispatcherArgs { Sender = sender, Event = e, Instance = HostingHelper.GetInstanceFromContext() });
			fireAndForgetDelegate(new Action(Dispatcher));
		}

		private delegate void DispatcherDelegate(object sender, NotifierServiceEventArgs e);

		private void Dispatcher() {
			AsyncDispatcherArgs args;
			if (!asyncDispatcherQueue.TryDequeue(out args))
				return;

			Dispatcher(args.Sender, args.Event, args.Instance);
		}

		private void Dispatcher(object sender, NotifierServiceEventArgs e, string instance) {
			try {
				if (instance != null)
					HostingHelper.SetInstanceContext(instance);

				// A negative sequence ID skips all ordering and goes straight to its handler.
				if (e.SequenceID < 0) {
					SendEvent(sender, e);
					return;
				}

				// Filled under the lock and sent after it is released, so handlers never run while
				// holding _dispatchMutex.
				List<PendingNotification> pendingNotifications = new List<PendingNotification>();

				lock (_dispatchMutex) {
					// Check for the sequencer existence in the last event number table.
					if (_lastSequencerNumber != null && _lastSequencerNumber.ContainsKey(e.SequenceID)) {
						// Need to dispatch an event that is inside the sequence.
						if (_lastSequencerNumber[e.SequenceID] == e.SequenceNumber - 1) {
							// The first event to send.
							pendingNotifications.Add(new PendingNotification(sender, e));
							// Now look for waiting events that follow this one in the sequence.
							ICollection<PendingNotification> pendingEventsInSequence =
								_sequencers.GetObjects(e.SequenceID);
							// -1 means no stored events were scanned, so the timer's minimum is
							// left untouched.
							int lastProcessed = -1;
							if (pendingEventsInSequence != null) {
								int numberOfSentEvents = _sequencers.Count(e.SequenceID);

								// Keys of the events taken for dispatching, removed from the sequencer after the loop.
								List<int> keysRemoved = new List<int>();

								bool dispatchGap = false;
								int highestSequence = int.MinValue;
								foreach (PendingNotification pn in pendingEventsInSequence) {
									if (pn.EventArgs.SequenceNumber > highestSequence)
										highestSequence = pn.EventArgs.SequenceNumber;
								}

								// Starts looking for waiting events after the last sent by its sequence number.
								lastProcessed = e.SequenceNumber + 1;

								int processedEvents;
								for (processedEvents = 0;
									 (numberOfSentEvents > 0) && (processedEvents <= numberOfSentEvents) && (lastProcessed <= highestSequence);
									 ++lastProcessed) {
									if (_sequencers.Contains(e.SequenceID, lastProcessed)) {
										processedEvents++;
										// A gap was found before this event: stop here and leave the rest waiting.
										if (dispatchGap) {
											break;
										}
										var value = _sequencers.GetObject(e.SequenceID, lastProcessed);
										keysRemoved.Add(lastProcessed);
										pendingNotifications.Add(value);
									}
									else {
										// Gap in the sequence.
										dispatchGap = true;
									}

									// Every stored event has been accounted for. The extra
									// increment replaces the one that break skips.
									if (processedEvents >= numberOfSentEvents) {
										lastProcessed++;
										break;
									}
								}

								// Removal is deferred until after the loop so the collection being
								// read is not changed while it is scanned.
								foreach (int index in keysRemoved)
									_sequencers.Remove(e.SequenceID, index);
							}

							// With nothing left waiting, the timer is no longer needed. Otherwise
							// its minimum moves to the first number not yet taken.
							if (_lostSequencersTimers.ContainsKey(e.SequenceID)
								&& _sequencers.Count(e.SequenceID) <= 0) {
								_lostSequencersTimers[e.SequenceID].StopTimer();
								_lostSequencersTimers.Remove(e.SequenceID);
							}
							else if (_lostSequencersTimers.ContainsKey(e.SequenceID) && lastProcessed >= 0) {
								_lostSequencersTimers[e.SequenceID].MinSequenceNumber = lastProcessed;
							}
						}
						else if (e.SequenceNumber > _lastSequencerNumber[e.SequenceID]) {
							Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] Not ordered event in ",
								  "SEQ:", e.SequenceID.ToString(), ". Expected ",
								  "SN:", (_lastSequencerNumber[e.SequenceID] + 1).ToString(),
								  " but received ", "SN:", e.SequenceNumber.ToString());
							AddOutOfOrderEvent(sender, e);
						}
						else
							Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] Event ignored in ",
								  "SEQ:", e.SequenceID.ToString(), ". Expected ",
								  "SN:", (_lastSequencerNumber[e.SequenceID] + 1).ToString(),
								  " but received ", "SN:", e.SequenceNumber.ToString(), ".");
					}
					else if (e.SequenceNumber == 1
						|| (_firstExpectedEventType != null && _firstExpectedEventType.Contains(e.EventType))
						// With no first event type, an event above 3 starts the sequence, after the
						// ones held below it.
						|| (_firstExpectedEventType == null && e.SequenceNumber > 3)) {
						// This is the first event that enters this sequencer.
						Trace(Dortarix.Tools.Trace.Level.VERBOSE,
							  "[EventSorter] First expected event type received (", "EVT:", e.EventType.ToString(), ").");

						// For the cases where the previews one or more sequences are received after this event (and it's 
						// the first of its sequence), we need to retrieve them and dispatch as well. In order to know
						// what are its predecessors, we separate them by comparing their sequence numbers:
						// SN:3 and EVT:Inviting must dispatch the previous SN:1 and SN:2 events.
						bool outOfOrder = false;
						// Collects any stored run that starts at the lowest stored number and is
						// contiguous below this event. Example: stored {1, 2}, received 3, so 1
						// and 2 go first.
						RetrievePreviousSequencers(pendingNotifications, e.SequenceID, e.SequenceNumber);
						if (pendingNotifications.Count > 0) {
							PendingNotification last = pendingNotifications[pendingNotifications.Count - 1];
							// The collected run does not end right before this event, so this
							// event cannot go yet.
							if (last != null && last.EventArgs.SequenceNumber + 1 != e.SequenceNumber) {
								outOfOrder = true;
							}
						}
						// Dispatch the first event now. Its automatically sent, no need to go any farther.
						if (!outOfOrder) {
							// The sequence is registered before the handlers run. Events arriving
							// meanwhile are then compared against it instead of being taken as
							// first events.
							UpdateLastSequenceNumber(e.SequenceID, e.SequenceNumber - 1);
							pendingNotifications.Add(new PendingNotification(sender, e));
						}
						else {
							AddOutOfOrderEvent(sender, e);
						}
					}
					else {
						// Sorter event found.
						Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] First event not received in the correct order! ",
							  "SEQ:", e.SequenceID.ToString(), ", ", "SN:", e.SequenceNumber.ToString());
						// Also starts the timer, so the timer may later force this event out even
						// if SN 1 never comes.
						AddOutOfOrderEvent(sender, e);
					}
				}

				// At least one notification was added to the list in the above lock. Send event(s) outside locking zone.
				if (pendingNotifications.Count > 0)
					SendEvent(pendingNotifications);
			}
			catch (Exception ex) {
				Trace(Dortarix.Tools.Trace.Level.ERROR, "[EventSorter] Exception while dispatching:", ex.ToString());
			}
		}

		/// <summary>
		/// Expects the caller to hold _dispatchMutex. Stops at the first missing number. Example:
		/// stored {1, 2, 5}, orderStamp 6: 1 and 2 are taken and 5 stays stored.
		/// </summary>
		private void RetrievePreviousSequencers(ICollection<PendingNotification> workUnit, int sequencerID, int orderStamp) {
			if (!_sequencers.Contains(sequencerID))
				return;

			int lastKnownNumber = int.MaxValue;
			int highestKnownNumber = int.MinValue;
			// It is necessary to take a snapshot of the keys because while 
			// iterating the indices some items may be added to _sequencers
			var keysRemoved = new List<int>();

			foreach (var e in _sequencers.GetObjects(sequencerID)) {
				if (e.EventArgs.SequenceNumber > highestKnownNumber)
					highestKnownNumber = e.EventArgs.SequenceNumber;
				if (e.EventArgs.SequenceNumber < lastKnownNumber)
					lastKnownNumber = e.EventArgs.SequenceNumber;
			}

			// Starts from the lowest stored number, not from 1, so a run that begins above 1 is
			// still released.
			for (int i = lastKnownNumber; (i <= highestKnownNumber) && (i < orderStamp); ++i) {
				if (!_sequencers.Contains(sequencerID, i))
					break;

				workUnit.Add(_sequencers.GetObject(sequencerID, i));
				keysRemoved.Add(i);
			}

			for (int i = 0; i < keysRemoved.Count; ++i)
				_sequencers.Remove(sequencerID, keysRemoved[i]);
		}

		/// <summary>
		/// Expects the caller to hold _dispatchMutex. Only one timer exists per sequence, and later
		/// events only widen its min/max range.
		/// </summary>
		private void AddOutOfOrderEvent(object sender, NotifierServiceEventArgs e) {
			if (_sequencers != null) {
				// Add the event to the hashtable queue for processing.
				_sequencers.Add(e.SequenceID, e.SequenceNumber, new PendingNotification(sender, e));

				TimerNotification timerSequencer;
				// Check if the timer for this sequencer exists to update the lowest and highest threshold for matching: It is necessary to know the
				// lowest not received and the highest received event to know when all events from a sequencer have been received.
				if (!_lostSequencersTimers.ContainsKey(e.SequenceID)) {
					// Lets register the timer.
					timerSequencer = new TimerNotification(e.SequenceID, EVENT_WAIT_TIMEOUT, TimerCB);

					_lostSequencersTimers.Add(e.SequenceID, timerSequencer);
				}
				else
					timerSequencer = _lostSequencersTimers[e.SequenceID];
				// Update the boundaries for the above understood purpose.
				timerSequencer.UpdateSequences(e.SequenceNumber);
			}
		}

		/// <summary>
		/// Callback for dispatching the pending events when something wrong happened along the sequenced events
		/// or even in multiple one-event sequences. If there's a gap and or some more events than expected in 
		/// the EventSorter queue, it will trigger a timer and dispatch the remaining events.
		/// </summary>
		/// <param name="state">Actually the TimerNotification object instance is passed to this method.</param>
		public void TimerCB(object state) {
			// Runs on a timer thread and repeats every period until the timer is stopped, so one
			// missing event may need several firings.
			try {
				if (state == null)
					return;
				lock (_dispatchMutex) {
					TimerNotification timerArgs = (TimerNotification)state;

					Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] Timer triggered! ",
						  "SEQ:", timerArgs.SequenceID.ToString());

					if (_sequencers.Contains(timerArgs.SequenceID)) {
						Trace(Dortarix.Tools.Trace.Level.INFO,
							  "[EventSorter] Dispatching pending events for ",
							  "SEQ:", timerArgs.SequenceID.ToString(), " min",
							  "SN:", timerArgs.MinSequenceNumber.ToString(),
							  " max", "SN:", timerArgs.MaxSequenceNumber.ToString());

						int indexFound;
						// Several events are waiting, so this looks for the first stored number at
						// or above the minimum, which lies past the gap.
						if (_sequencers.Count(timerArgs.SequenceID) > 1) {
							indexFound = timerArgs.MinSequenceNumber;

							for (; indexFound <= timerArgs.MaxSequenceNumber; ++indexFound) {
								// Find the first waiting event after the gap.
								if (_sequencers.Contains(timerArgs.SequenceID, indexFound))
									break;
							}
						}
						else if (_sequencers.Count(timerArgs.SequenceID) == 1) {
							// Only one event stored in the sequencer: that is the one to dispatch.
							indexFound = -1;
							foreach (PendingNotification pd in _sequencers.GetObjects(timerArgs.SequenceID)) {
								indexFound = pd.EventArgs.SequenceNumber;
							}
						}
						else {
							// The sequence is known but holds no events, and the minimum is
							// already behind the last dispatched number. Stale entries are purged
							// and no dispatch happens.
							indexFound = timerArgs.MinSequenceNumber;

							if (_lastSequencerNumber.ContainsKey(timerArgs.SequenceID) &&
								 _lastSequencerNumber[timerArgs.SequenceID] > indexFound) {
								Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] Min ", "SN:", indexFound.ToString(),
								", last ", "SN:", _lastSequencerNumber[timerArgs.SequenceID].ToString());

								// Delete all the entries that were already processed, without dispatching them.
								foreach (PendingNotification pd in _sequencers.GetObjects(timerArgs.SequenceID)) {
									if (pd.EventArgs.SequenceNumber <= _lastSequencerNumber[timerArgs.SequenceID]) {
										_sequencers.Remove(timerArgs.SequenceID, pd.EventArgs.SequenceNumber);
										Trace(Dortarix.Tools.Trace.Level.WARNING, "[EventSorter] ... Deleted ",
											  "SN:", pd.EventArgs.SequenceNumber.ToString(), " of ",
											  "SEQ:", timerArgs.SequenceID.ToString());
									}
								}

								timerArgs.MinSequenceNumber = _lastSequencerNumber[timerArgs.SequenceID];
								return;
							}
						}

						// The last number is forced to just before the found event, so the
						// re-queued event passes the next-expected check. Missing numbers in
						// between are skipped for good. Example: last 4, stored {7, 8}: last
						// becomes 6, 7 is dispatched, and 8 follows from the stored table.
						_lastSequencerNumber[timerArgs.SequenceID] = indexFound - 1;

						PendingNotification pending = _sequencers.GetObject(timerArgs.SequenceID, indexFound);
						// Remove the event from the sorter.
						_sequencers.Remove(timerArgs.SequenceID, indexFound);

						// Re-queued through the normal path rather than called here, because this
						// thread holds the lock.
						if (pending != null)
							AsyncDispatcher(pending.Sender, pending.EventArgs);
					}
					else if (_lostSequencersTimers.ContainsKey(timerArgs.SequenceID)
								&& _sequencers.Count(timerArgs.SequenceID) <= 0) {
						_lostSequencersTimers[timerArgs.SequenceID].StopTimer();
						_lostSequencersTimers.Remove(timerArgs.SequenceID);
					}
				}
			}
			catch (Exception e) {
				Trace(Dortarix.Tools.Trace.Level.ERROR, "[EventSorter] ... TimerCB Exception ", e.ToString());
			}
		}

		/// <summary>
		/// Clears handlers collection.
		/// </summary>
		public void ClearHandlers() {
			lock (_dispatchMutex) {
				if (_eventsCB != null)
					_eventsCB.Clear();
			}
		}
	}

	/// <summary>
	/// Class representing a notification entifier service event arguments that need dispatching.
	/// </summary>
	public class PendingNotification {
		/// <summary>
		/// Immutable pair of sender and event, held in the sequencer table until its turn comes.
		/// </summary>
		private readonly object sender;
		private readonly NotifierServiceEventArgs eventArgs;

		/// <summary>
		/// Sender of the event.
		/// </summary>
		public object Sender {
			get {
				return sender;
			}
		}

		/// <summary>
		/// Event.
		/// </summary>
		public NotifierServiceEventArgs EventArgs {
			get {
				return eventArgs;
			}
		}

		public PendingNotification(object sender, NotifierServiceEventArgs e) {
			this.sender = sender;
			eventArgs = e;
		}
	}

	/// <summary>
	/// Class representing a notification timer.
	/// </summary>
	public class TimerNotification {
		/// <summary>
		/// Tracks the range of numbers held for one sequence and owns the repeating timer that
		/// forces them out.
		/// </summary>
		private readonly int sequenceID;
		private Timer timer;

		/// <summary>
		/// Min notification.
		/// </summary>
		public int MinSequenceNumber {
			get {
				return minSequenceNumber;
			}
			set {
				minSequenceNumber = value;
				// The maximum is raised along with the minimum so the timer's scan range never
				// ends up empty.
				maxSequenceNumber = Math.Max(maxSequenceNumber, minSequenceNumber);
			}
		}

		/// <summary>
		/// Max notification.
		/// </summary>
		public int MaxSequenceNumber {
			get {
				return maxSequenceNumber;
			}
		}

		/// <summary>
		/// ID of the sequence.
		/// </summary>
		public int SequenceID {
			get {
				return sequenceID;
			}
		}

		/// <summary>
		/// These sentinels mean no number has been recorded yet. UpdateSequences replaces them on
		/// its first call.
		/// </summary>
		private int minSequenceNumber = int.MaxValue;
		private int maxSequenceNumber = int.MinValue;

		/// <summary>
		/// Creates the timer object.
		/// </summary>
		/// <param name="sequenceID">ID of the sequence.</param>
		/// <param name="timerPeriod">Timer timeout.</param>
		/// <param name="timerCB">Timer callback.</param>
		public TimerNotification(int sequenceID, TimeSpan timerPeriod, TimerCallback timerCB) {
			this.sequenceID = sequenceID;
			// The timer first fires after one period and then repeats with it. The object itself
			// is passed as the callback state, which TimerCB casts back.
			timer = new Timer(timerCB, this, timerPeriod, timerPeriod);
		}

		/// <summary>
		/// Update sequences.
		/// </summary>
		/// <param name="number">New sequence number.</param>
		public void UpdateSequences(int number) {
			// The first number recorded becomes both bounds. Later numbers can only widen the
			// range.
			if (minSequenceNumber == int.MaxValue)
				minSequenceNumber = number;
			if (maxSequenceNumber == int.MinValue)
				maxSequenceNumber = number;

			if (number > maxSequenceNumber)
				maxSequenceNumber = number;
			else if (number < minSequenceNumber)
				minSequenceNumber = number;
		}

		/// <summary>
		/// Stop the timer.
		/// </summary>
		public void StopTimer() {
			if (timer != null) {
				try {
					// The timer is disabled before disposal. Exceptions are ignored, and the null
					// reference makes repeated calls do nothing.
					timer.Change(Timeout.Infinite, Timeout.Infinite);
					timer.Dispose();
				}
				catch { }
				timer = null;
			}
		}
	}

	/// <summary>
	/// Class representing a notification subscription.
	/// </summary>
	public class Subscription {
		/// <summary>
		/// One handler per event type, with an optional context passed when the sorter subscribes
		/// on the entity.
		/// </summary>
		private readonly int eventTypeID;
		private readonly NotifierServiceEventHandler cbHandler;
		private readonly string context;

		/// <summary>
		/// Event type ID.
		/// </summary>
		public int EventTypeID {
			get {
				return eventTypeID;
			}
		}

		/// <summary>
		/// Event handler.
		/// </summary>
		public NotifierServiceEventHandler Handler {
			get {
				return cbHandler;
			}
		}

		/// <summary>
		/// Content context.
		/// </summary>
		public string Context {
			get {
				return context;
			}
		}

		/// <summary>
		/// Constructor for net event class.
		/// </summary>
		/// <param name="eventID">ID of the event.</param>
		/// <param name="handler">Delegate to invoke.</param>
		/// <param name="context">String with the context.</param>
		public Subscription(int eventID, NotifierServiceEventHandler handler, string context) {
			eventTypeID = eventID;
			cbHandler = handler;
			this.context = context;
		}
	}
}
