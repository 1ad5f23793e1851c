/*
 * Hands out sequential IDs: Number atomically increments the counter and returns the new value, so
 * a new instance yields 1 first, while PeekNumber reads or overwrites it without incrementing.
 */
using System.Threading;

namespace Dortarix.Tools
{
    [System.Serializable]
    public class Sequencer
    {
        public Sequencer(int id) { this.id = id; }
        public Sequencer(int id, int number)
        {
            this.id = id;
            this.number = number;
        }
        public int Number { get { return Interlocked.Increment(ref number); } }
        public int PeekNumber { get { return number; } set { number = value; } }
        public int ID { get { return id; } set { id = value; } }

        private int id;
        private int number;
    }
}
