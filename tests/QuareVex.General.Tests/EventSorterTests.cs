/*
 * Checks EventSorter in the test's own domain, with no notifier involved. Events go straight into
 * OnAnyNotification, and each handler appends "type:number" to a shared list. The tests then
 * compare that list with the order and content the sorter should release.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.Tools;
using Xunit;

namespace Dortarix.QuareVex.General.Tests
{
    public class EventSorterTests
    {
        /// <summary>
        /// The Sequencer gets number - 1, and the expected strings show the event recorded under
        /// number itself, so Event(10, 1, 3) comes out as "10:3".
        /// </summary>
        private static NotifierServiceEventArgs Event(int type, int sequence, int number)
        {
            return new NotifierServiceEventArgs(type, number, (string)null, new Sequencer(sequence, number - 1));
        }

        private static EventSorter Sorter(List<string> delivered, params int[] types)
        {
            // The third argument calls each delegate given to it directly with DynamicInvoke; the
            // tests assert right after their calls without waiting for any delivery.
            var sorter = new EventSorter(new Entity(SubscriberType.NonRedundantObjectRef, null), null, (d, args) => d.DynamicInvoke(args));
            foreach (int type in types)
            {
                sorter.AddNotificationHandler((sender, e) => { lock (delivered) delivered.Add(e.EventType + ":" + e.SequenceNumber); }, type);
            }
            return sorter;
        }

        [Fact]
        public void ASequenceStartingAboveOneIsDeliveredWholeAndInOrder()
        {
            var delivered = new List<string>();
            var sorter = Sorter(delivered, 10);
            foreach (int n in new[] { 2, 3, 4, 5, 6, 7 })
            {
                sorter.OnAnyNotification(null, Event(10, 1, n));
            }
            Assert.Equal(new[] { "10:2", "10:3", "10:4", "10:5", "10:6", "10:7" }, delivered);
        }

        [Fact]
        public void ATerminatedSequenceDropsTheEventsItHeld()
        {
            var delivered = new List<string>();
            var sorter = Sorter(delivered, 10);
            sorter.OnAnyNotification(null, Event(10, 1, 1));
            // Number 2 has not come yet, so number 3 stays held and is not delivered.
            sorter.OnAnyNotification(null, Event(10, 1, 3));
            sorter.TerminateSequencer(1);
            // the sequence ID starts again: number 3 of the old sequence is not part of it
            sorter.OnAnyNotification(null, Event(10, 1, 1));
            sorter.OnAnyNotification(null, Event(10, 1, 2));
            Assert.Equal(new[] { "10:1", "10:1", "10:2" }, delivered);
        }
    }
}
