// The stand-in's notifier: entities register their handler contexts (with a lifetime and the
// in-order flag), and each notification sent is delivered to every live entity registered for its
// event type (and context) through that entity's RemoteCallBackHandler, with the sequence numbers
// it carries. An in-order entity gets each sequence's events in number order.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Dortarix.QuareVex.General;
using Dortarix.Tools;

namespace BackEndStandIn
{
    public class NotifierService : INotifierService
    {
        private class Registration
        {
            public EntityID ID;
            public List<NotifierServiceEventHandlerContext> Contexts;
            public DateTime Expires;
            public bool InOrder;
            public readonly Dictionary<int, int> NextNumber = new Dictionary<int, int>();
            public readonly Dictionary<int, SortedList<int, NotifierServiceEventArgs>> Held = new Dictionary<int, SortedList<int, NotifierServiceEventArgs>>();
        }

        private readonly Dictionary<long, Registration> registrations = new Dictionary<long, Registration>();
        private long lastID;

        public EntityID RegisterEntity(EntityID entityID, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            return RegisterEntity(entityID, TimeSpan.Zero, notifierServiceEventHandlerContextList, false);
        }

        public void RegisterEntityAsync(AsyncCallback cb, EntityID entityID, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            RegisterEntity(entityID, notifierServiceEventHandlerContextList);
        }

        public EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList)
        {
            return RegisterEntity(entityID, regLifeTime, notifierServiceEventHandlerContextList, false);
        }

        /// <summary>
        /// A lifetime of zero or less never expires. An entity that has an identity keeps it.
        /// </summary>
        public EntityID RegisterEntity(EntityID entityID, TimeSpan regLifeTime, List<NotifierServiceEventHandlerContext> notifierServiceEventHandlerContextList, bool receiveInOrderEvents)
        {
            lock (registrations)
            {
                if (!entityID.hasIdentity)
                {
                    entityID.SetIdentity(++lastID);
                }
                registrations[entityID.ID] = new Registration
                {
                    ID = entityID,
                    Contexts = notifierServiceEventHandlerContextList ?? new List<NotifierServiceEventHandlerContext>(),
                    Expires = regLifeTime > TimeSpan.Zero ? DateTime.UtcNow + regLifeTime : DateTime.MaxValue,
                    InOrder = receiveInOrderEvents
                };
                return entityID;
            }
        }

        public void UnRegisterEntity(EntityID entityID)
        {
            UnRegisterEntitySynch(entityID);
        }

        public void UnRegisterEntitySynch(EntityID entityID)
        {
            lock (registrations)
            {
                registrations.Remove(entityID.ID);
            }
        }

        public void KeepAliveRegistration(EntityID subscriber, TimeSpan extendedTime)
        {
            lock (registrations)
            {
                Registration registration;
                if (registrations.TryGetValue(subscriber.ID, out registration) && registration.Expires != DateTime.MaxValue)
                {
                    registration.Expires = DateTime.UtcNow + extendedTime;
                }
            }
        }

        public bool CheckRegistration(EntityID subscriber)
        {
            lock (registrations)
            {
                Registration registration;
                return registrations.TryGetValue(subscriber.ID, out registration) && registration.Expires > DateTime.UtcNow;
            }
        }

        public void SendNotification(NotifierServiceEventArgs eventArgs)
        {
            eventArgs.NSArriveTime = DateTime.Now;
            var deliveries = new List<KeyValuePair<NotifierServiceEventHandlerContext, NotifierServiceEventArgs>>();
            lock (registrations)
            {
                foreach (Registration registration in registrations.Values.Where(r => r.Expires > DateTime.UtcNow))
                {
                    foreach (NotifierServiceEventHandlerContext context in registration.Contexts.Where(c => Matches(c, eventArgs)))
                    {
                        foreach (NotifierServiceEventArgs ready in Release(registration, eventArgs))
                        {
                            deliveries.Add(new KeyValuePair<NotifierServiceEventHandlerContext, NotifierServiceEventArgs>(context, ready));
                        }
                    }
                }
            }
            foreach (var delivery in deliveries)
            {
                delivery.Value.NSLeaveTime = DateTime.Now;
                delivery.Key.EventHandler.BeginCallBackEvent("notifier", delivery.Value, null, null);
            }
        }

        private static bool Matches(NotifierServiceEventHandlerContext context, NotifierServiceEventArgs eventArgs)
        {
            return context.EventType == eventArgs.EventType
                && (context.EventContext == null || (eventArgs.EventContext != null && eventArgs.EventContext.Contains(context.EventContext)));
        }

        /// <summary>
        /// The events an entity may have now: this one, or for an in-order entity the run of its
        /// sequence that this one completes (held ones included).
        /// </summary>
        private static IEnumerable<NotifierServiceEventArgs> Release(Registration registration, NotifierServiceEventArgs eventArgs)
        {
            if (!registration.InOrder || eventArgs.SequenceID < 0)
            {
                return new[] { eventArgs };
            }
            int next;
            if (!registration.NextNumber.TryGetValue(eventArgs.SequenceID, out next))
            {
                next = 1;
            }
            SortedList<int, NotifierServiceEventArgs> held;
            if (!registration.Held.TryGetValue(eventArgs.SequenceID, out held))
            {
                registration.Held[eventArgs.SequenceID] = held = new SortedList<int, NotifierServiceEventArgs>();
            }
            if (eventArgs.SequenceNumber >= next)
            {
                held[eventArgs.SequenceNumber] = eventArgs;
            }
            var ready = new List<NotifierServiceEventArgs>();
            while (held.ContainsKey(next))
            {
                ready.Add(held[next]);
                held.Remove(next);
                next++;
            }
            registration.NextNumber[eventArgs.SequenceID] = next;
            return ready;
        }

        public void TerminateSequencer(Sequencer sequencer)
        {
            lock (registrations)
            {
                foreach (Registration registration in registrations.Values)
                {
                    registration.NextNumber.Remove(sequencer.ID);
                    registration.Held.Remove(sequencer.ID);
                }
            }
        }

        public void RefreshComponentLocation(IComponentLocationEventValue eventValue)
        {
            throw new NotSupportedException("The back-end stand-in does not refresh component locations.");
        }
    }
}
