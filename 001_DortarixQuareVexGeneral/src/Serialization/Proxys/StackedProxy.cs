/*
 * Wraps another proxy object inside a Proxy<T> so both travel together when serialized. The inner
 * object is written under the key proxy and read back by the deserialization constructor.
 */
using System;
using System.Runtime.Serialization;

namespace Dortarix.QuareVex.General.Serialization.Proxys
{
    [Serializable]
    public class StackedProxy<T> : Proxy<T>
	{	
		protected object proxy;

        public object InnerProxy
        {
            get { return proxy; }
        }
        
        public StackedProxy( int ID, int componentID, object proxy ) : base( ID, componentID )
		{			
			this.proxy = proxy;
		}

		protected StackedProxy( SerializationInfo info, StreamingContext context )
			: base(info, context)
		{
			// Uses the same key, proxy, that GetObjectData writes.
			proxy = info.GetValue("proxy",typeof(object)); 
		}			

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("proxy",proxy);
		}
	}
}
