using System;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// Represents the DataWarehouse Instance
    /// </summary>
    [Serializable]
    public class DataWarehouseInstance
    {
        /// <summary>
        /// InstanceID
        /// </summary>
        public int InstanceID { get; set; }

        /// <summary>
        /// InstanceName
        /// </summary>
        public string InstanceName { get; set; }

        /// <summary>
        /// Is it the default instance?
        /// </summary>
        public bool IsDefault { get; set; }

        /// <summary>
        /// Equals.
        /// </summary>
        /// <param name="obj">Object.</param>
        /// <returns>Returns true on success, false otherwise.</returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            DataWarehouseInstance strObj = obj as DataWarehouseInstance;

            if (strObj == null)
            {
                return false;
            }

            return this.InstanceID == strObj.InstanceID
                && this.InstanceName == strObj.InstanceName
                && this.IsDefault == strObj.IsDefault;
        }

        /// <summary>
        /// HashCode Method override.
        /// </summary>
        /// <returns>Returns the hash code for this instance.</returns>
        public override int GetHashCode()
        {
            return unchecked(((17 * 23 + this.InstanceID.GetHashCode()) * 23 + (this.InstanceName ?? string.Empty).GetHashCode()) * 23 + this.IsDefault.GetHashCode());
        }
    }
}
