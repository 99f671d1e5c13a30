using System;
using System.Runtime.InteropServices;

namespace GALVONIA.WaiterKey
{
	/// <summary>
	/// Arguments with data passed in <see cref="IWaiterKeyActionService.WaiterKeyAction"/>
	/// </summary>
	[
		Guid( "7317F452-48B9-42CE-BF66-E5A44DAF89D2" ),
		ClassInterface( ClassInterfaceType.None )
	]
	public class WaiterKeyActionEventArgs : System.EventArgs, IWaiterKeyActionEventArgs
	{
		/// <summary>
		/// Last iButton serial number from which the event was captured.
		/// </summary>
		private byte[] _keyId;

		/// <summary>
		/// The action captured. 
		/// </summary>
		private WaiterKeyActionType _type;

		/// <exception cref="ArgumentNullException">Thrown when <paramref name="waiterKeyId"/> is null</exception>
		internal WaiterKeyActionEventArgs( byte[] waiterKeyId, WaiterKeyActionType type )
		{
			// Only null is rejected; an empty array is accepted.
			if( waiterKeyId == null )
				throw new ArgumentNullException( "waiterKeyId", "waiter key id cannot be null or empty" );
			// The array is kept by reference, not copied.
			_keyId = waiterKeyId;
			_type = type;
		}

		/// <summary>
		/// Byte array identifier of the detected key.
		/// </summary>
		public byte[] WaiterKeyId { get { return _keyId; } }

		/// <summary>
		/// Type of captured action.
		/// </summary>
		public WaiterKeyActionType Type { get { return _type; } }

		/// <summary>
		/// iButton identifier as 64 bit hexadecimal string
		/// </summary>
		public string IdAsString()
		{
			// Bytes are written in array order as two uppercase hex digits each, so {0x01, 0xAB}
			// gives "01AB"; an empty array gives an empty string.
			return BitConverter.ToString( _keyId ).Replace( "-", string.Empty );
		}

		/// <summary>
		/// iButton identifier as ulong value
		/// </summary>
		public ulong IdAsUlong()
		{
			// Reads the first 8 bytes in the machine's byte order, so digit order can differ from
			// IdAsString; fewer than 8 bytes throws.
			return ( ulong )BitConverter.ToInt64( _keyId, 0 );
		}

		/// <returns>iButton identifier prefixed by <see cref="WaiterKeyActionType"/></returns>
		public override string ToString()
		{
			return string.Format( "{0}-{1}", _type, IdAsString() );
		}

	}//class WaiterKeyActionEventArgs

}//namespace GALVONIA.WaiterKey
