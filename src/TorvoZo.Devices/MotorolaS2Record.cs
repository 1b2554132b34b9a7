/*
 * Holds one S-record as its type, byte count, address and its own copy of the data bytes, all
 * read-only after construction.
 */
using System;

namespace TorvoZo.Devices
{
	public class MotorolaS2Record
	{
		#region Members
		private byte m_nType;
		private byte m_nCount;
		private UInt32 m_dwAdress;
		private byte[] m_pData;
		#endregion

		#region Constructor
		private MotorolaS2Record()
		{
			m_nType = 0;
			m_nCount = 0;
			m_dwAdress = 0;
			m_pData = null;
		}
		public MotorolaS2Record(byte nType, byte nCount, UInt32 dwAdress, byte[] pData)
		{
			m_nType = nType;
			m_nCount = nCount;
			m_dwAdress = dwAdress;
			// Copies exactly nCount bytes from pData. A zero count leaves Data null, and a pData
			// shorter than nCount makes Array.Copy throw.
			m_pData = nCount > 0 ? new byte[nCount] : null;
			if (m_pData != null)
				Array.Copy(pData, 0, m_pData, 0, nCount);
		}
		#endregion

		#region Properties
		public byte Type
		{
			get { return m_nType; }
		}
		public byte Count
		{
			get { return m_nCount; }
		}
		public UInt32 Address
		{
			get { return m_dwAdress; }
		}
		public byte[] Data
		{
			get { return m_pData; }
		}
		#endregion
	}
}
