/*
 * Wraps one ShelfItemOperationType value fixed at construction and answers, for each shelf
 * operation, whether that operation's bits are set in it.
 */
namespace Dortarix.QuareVex.General.Shelf
{
    [System.Serializable()]
    public class ShelfItemCanDo
    {
        private ShelfItemOperationType canDo;
        
        #pragma warning disable S1118
        public ShelfItemCanDo(ShelfItemOperationType canDo)
        #pragma warning restore S1118
        {
            this.canDo = canDo;
        }

        public System.Boolean CanDoChangeShelf()
        {
            // Any shared bit counts as true; for a value built from Enqueue | Move, CanDoEnqueue
            // and CanDoMove both return true.
            return (this.canDo & ShelfItemOperationType.ChangeShelf) != 0;
        }
        
        public System.Boolean CanDoEnqueue()
        {
            return (this.canDo & ShelfItemOperationType.Enqueue) != 0;
        }
        
        public System.Boolean CanDoUnshelve()
        {
            return (this.canDo & ShelfItemOperationType.UnShelve) != 0;
        }

        public System.Boolean CanDoMove()
        {
            return (this.canDo & ShelfItemOperationType.Move) != 0;
        }
    }
}
