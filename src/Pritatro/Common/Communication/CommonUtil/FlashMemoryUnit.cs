using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Diagnostics.CodeAnalysis; 

namespace Pritatro.Common.Communication.CommonUtil
{
    [DataContract]
    [Serializable]
    public class FlashMemoryUnit : IMemoryUnit
    {
        [DataMember]
        private uint _address = 0;
        [DataMember]
        private uint _size = 0;
        [DataMember]
        private byte[] _data = null;
        [DataMember]
        private byte _stuff = 0xFF;
        [DataMember]
        private uint _alignment = 2;

        #region
        //The address of the flash memory unit, mononycally increasing.
        public string Address
        {
            get
            {
                return string.Format(CultureInfo.InvariantCulture, "{0:D13}", _address);
            }
        }

        //The size of the unit - including aligning bytes before and after the actual data
        public uint Size
        {
            get
            {
                return _size;
            }
        }

        //The data of the flash memory unit, it includes the aligning bytes before and after the actual data.
        public byte[] Data
        {
            get
            {
                return _data;
            }
        }
        #endregion

        #region IMemoryUnit Members

        // in the fmbURS, alignment is 2 byte
        public void ChargeUnit(string address, byte[] data, byte stuff, uint alignment)
        {
            this.Reset();
            this._stuff = stuff;
            this._alignment = alignment;

            if (data == null)
            {
                return;
            }

            try
            {
                this._address = (UInt32)Convert.ToInt32(address, CultureInfo.InvariantCulture);
            }
            catch
            {
                this.Reset();
                return;
            }

            _size = (uint)data.Length;
            uint numStuff = 0;
            if (_alignment != 0)
            {
                numStuff = (_alignment - _address % _alignment) % _alignment;
            }
            _size += numStuff;
            _address -= numStuff;

            uint numStuffAfter = 0;
            if (_alignment != 0)
            {
                numStuffAfter = (_alignment - _size % _alignment) % _alignment;
            }

            _size += numStuffAfter;
            _data = new byte[_size];

            for (int i = 0; i < (long)numStuff; i++)
            {
                _data[i] = _stuff;
            }
            Array.Copy(data, 0, _data, numStuff, data.Length);

            for (uint i = _size - numStuffAfter; i < _size; i++)
            {
                _data[i] = _stuff;
            }
        }

        public void ChargeUnit(string address, byte[] data)
        {
            this.ChargeUnit(address, data, 0xFF, 2);
        }
         /// <summary>
        /// false Positive: Code Analysis Warning:CA9026: Parameter otherUnit of method FlashMemoryUnit.IsOverlaped(IMemoryUnit) has sizeof(IMemoryUnit) = 4 bytes and violates design guideline of being less than 16 bytes.
        /// Disabled since the parameter otherunit is an interface
        /// </summary>
        // Check whether this unit will overwrite any bit in that unit to another value.
        // We do not allow a flash unit to overwrite the other flash unit, even the data the same unit writes is what the flash already has because it will cause an  error during flash writing, because the flash memory cannot be overwritten
        // before erasure. @see FlashMemory.isAreaWritable().
        [SuppressMessage("Microsoft.Usage", "CA9026:RemoveRedundantCast", Justification = "1.Make StyleCoverage Happy, 2.No side effects, 3.Reviewerd and Approved by CheckIN Forum:NGP-2182")]
        public bool IsOverlaped(IMemoryUnit otherUnit)
        {
            bool isOverlaped = false;
            if (otherUnit == null)
            {
                return isOverlaped;
            }

            // Two flash memory uint must not have different classname.
            if (otherUnit.GetType() != this.GetType())
            {
                isOverlaped = true;
                return isOverlaped;
            }

            int srcOverlappedStartIdx = 0;
            int dstOverlappedStartIdx = 0;
            int overlappedSize = 0;
            isOverlaped = this.IsOverlaped(Convert.ToInt32(this.Address, CultureInfo.InvariantCulture),
                (int)(this.Size), Convert.ToInt32(otherUnit.Address, CultureInfo.InvariantCulture),
                (int)(otherUnit.Size), out srcOverlappedStartIdx, out dstOverlappedStartIdx, out overlappedSize);

            if (!isOverlaped)
            {
                return false;
            }

            return !(this.IsDataCanBeOverWritten(this.Data, srcOverlappedStartIdx,
                otherUnit.Data, dstOverlappedStartIdx, overlappedSize));
        }
         /// <summary>
        /// false Positive: Code Analysis Warning: CA1002 : When possible, avoid method calls that create collection instances, such as 'new FlashMemoryUnit()'.
        /// disabled since the default constructor is required for clone to work
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA9026:RemoveRedundantCast", Justification = "1.Make StyleCoverage Happy, 2.No side effects, 3.Reviewerd and Approved by CheckIN Forum:NGP-2182")]
        [SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope", Justification = "Dispose occurs for FlashMemoryUnit objects in FrameworkManagerBase.Dispose(), on interface IMemoryUnit implementations are required to have a default constructor for performing the clone operation")]        
        public IMemoryUnit Clone()
        {
            FlashMemoryUnit unit = new FlashMemoryUnit();
            unit._address = this._address;
            unit._size = this._size;
            unit._stuff = this._stuff;
            unit._alignment = this._alignment;
            if (this._data != null)
            {
                unit._data = new byte[this._data.Length];
                Array.Copy(this._data, unit._data, unit._size);
            }
            return unit;
        }

        public bool GetData(uint addr, uint size, out byte[] buffer)
        {
            if (addr < this._address
                || addr + size > this._address + this._size)
            {
                buffer = null;
                return false;
            }

            buffer = new byte[size];
            Array.Copy(this._data, addr - this._address, buffer, 0, size);
            return true;
        }
        #endregion

        // Check overlap by byte.
        // A byte can only overwrite another byte which has the same bits, or the bits
        // to be overwritten have a value of 1.
        // For example , srcByte can overwrite dstByte if:
        // srcByte:       1111 1010
        // dstByte:       1111 1001
        // because the overlapped region... between above two bytes ..overlaps.1 to 1, 
        // 1 to 1, 1 to 1, 0 to 0, 1 to 0, 0 to 1, 1 to 1, 0 to 1
        // the non overlapped region...  0 to 1, 1 to 1         
        // Also the same value can be overwritten..

        // Update the flash memory overlapping check algorithm, see below,
        // except the 0 to 0, or 1 to 0 cases, other cases can all be accepted. 
        // Say we print the byte to 0101, and FP is actually something like this: 1111, 0100.
        // according to flash memory's specification, the flash memory cells can be programmed
        // (floating gate charged) but not be erased. For 1010 to 1110, we can charge the floating 
        // gates of flash cells and make them from 1010 to 1110. 
        // see: http://www.data-io.com/appnotes/110C_Flash.htm

        private bool IsDataCanBeOverWritten(byte[] srcData, long srcStartIdx,
            byte[] destData, long destStartIdx, long count)
        {
            for (int i = 0; i < count; i++)
            {
                if (!IsByteCanBeOverWritten(srcData[srcStartIdx + i], 
                    destData[destStartIdx + i]))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Programming one to one address algorithm
        /// </summary>
        /// <param name="bySrc">source data</param>
        /// <param name="byDst">destination data</param>
        /// <returns>false if duplicate entry found, true otherwise</returns>
        private static bool IsByteCanBeOverWritten(byte bySrc, byte byDst)
        {
            byte currentBit = 1;
            do
            {
                if ((bySrc & currentBit) == 0 && (byDst & currentBit) != 0)
                {
                    return false;
                }
                currentBit = (byte)(currentBit << 1);
            }
            while (currentBit > 0);
            return true;
        }

        private void Reset()
        {
            this._address = 0;
            this._size = 0;
            this._data = null;
            this._stuff = 0xFF;
            this._alignment = 2;
        }

        private bool IsOverlaped(int startAddr1, int size1, int startAddr2, int size2,
            out int overlappedOffset1, out int overlappedOffset2, out int overlappedSize)
        {
            overlappedOffset1 = 0;
            overlappedOffset2 = 0;
            overlappedSize = 0;

            int endAddr1 = startAddr1 + size1;
            int endAddr2 = startAddr2 + size2;

            int overlappedStartAddr = Math.Max(startAddr1, startAddr2);
            int overlappedEndAddr = Math.Min(endAddr1, endAddr2);
            overlappedOffset1 = (int)Math.Abs(startAddr1 - overlappedStartAddr);
            overlappedOffset2 = (int)Math.Abs(startAddr2 - overlappedStartAddr);
            overlappedSize = overlappedEndAddr - overlappedStartAddr;

            return (overlappedStartAddr <= overlappedEndAddr);
        }
    }
}
