namespace Dortarix.QuareVex.General.Shelf
{
    /// <summary>
    /// Callback category
    /// </summary>
    [System.Serializable()]
    public class Category
    {
        /// <summary>
        /// ID value
        /// </summary>
#pragma warning disable CA1720
        public System.Int32 ID { get; private set; }
#pragma warning restore CA1720
        /// <summary>
        /// Description
        /// </summary>
        public System.String Name { get; private set; }

        /// <summary>
        /// Constructor
        /// </summary>
        #pragma warning disable S1118
        public Category(System.Int32 ID, System.String name)
        { this.ID = ID; this.Name = name; }
        #pragma warning restore S1118
    }
}
