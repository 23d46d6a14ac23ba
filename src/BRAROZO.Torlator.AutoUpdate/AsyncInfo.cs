/*
 * Holds a byte array together with a stream in one object, so both can be passed around as a
 * single value; it has no logic beyond property access.
 */
using System.IO;

namespace BRAROZO.Torlator.AutoUpdate
{
	/// <summary>
	/// Summary description for AsyncInfo.
	/// </summary>
	public class AsyncInfo
	{
		private byte[] _ByteArray;
		private System.IO.Stream _DataStream;

		public byte[] ByteArray
		{
			get{return this._ByteArray;}
			set{this._ByteArray=value;}
		}

		public System.IO.Stream DataStream
		{
			get{return this._DataStream;}
			set{this._DataStream=value;}
		}

		public AsyncInfo(byte[] array,System.IO.Stream datastream)
		{
			this.ByteArray=array;
			this.DataStream=datastream;
		}
	}
}
