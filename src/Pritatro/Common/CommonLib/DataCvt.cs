/*
 * Converts values between the byte layouts used by device data and the text and numbers shown in a
 * grid: hex and BCD strings, big- or little-endian integers, zero-terminated byte strings and
 * frequencies. No method keeps state, since every field is a constant. The private helpers
 * IntToHexChar, HexCharToInt and CvtHexstringToAByte do the per-digit work that the public hex,
 * BCD and display methods build on. Several methods catch any failure and throw a plain Exception
 * with a fixed message and no inner exception, so callers cannot see the original exception type.
 */
using System;
using System.Globalization;
using System.Text;

namespace Pritatro.Common.CommonLib
{
    /// <summary>
    /// This class used for data convert between GUI and CAL
    /// </summary>
    public class DataCvt
    {
        private const string STR_0 = "0";
        private const string STR_1 = "1";
        private const string STR_F = "F";
        private const char CHAR_A_UPPER = 'A';
        private const char CHAR_B_UPPER = 'B';
        private const char CHAR_C_UPPER = 'C';
        private const char CHAR_D_UPPER = 'D';
        private const char CHAR_E_UPPER = 'E';
        private const char CHAR_F_UPPER = 'F';
        private const char CHAR_A_LOWER = 'a';
        private const char CHAR_B_LOWER = 'b';
        private const char CHAR_C_LOWER = 'c';
        private const char CHAR_D_LOWER = 'd';
        private const char CHAR_E_LOWER = 'e';
        private const char CHAR_F_LOWER = 'f';
        private const char CHAR_X_UPPER = 'X';
        private const char CHAR_X_LOWER = 'x';
        private const char CHAR_0 = '0';
        /// <summary>
        /// Added to a letter's offset from 'A' to give its digit value, so 'A' maps to 10.
        /// </summary>
        private const int DECIMAL = 10;
        private const int OCTAL = 8;
        /// <summary>
        /// The radix of one byte position in the integer and byte-array conversions.
        /// </summary>
        private const int UINT_256 = 256;

        /// <summary>
        /// Convert the target column value to string, which used for insert into datatable
        /// </summary>
        /// <param name="val"></param>
        /// <returns></returns>
        public string GetString(object val)
        {
            // Null gives an empty string and arrays are formatted by GetArrayString. Any other
            // value goes through Convert.ToString with the invariant culture, so numbers do not
            // pick up local separators.
            string retVal = string.Empty;
            if (val != null)
            {
                Array tmpVal = val as Array;

                if (tmpVal != null)
                {
                    retVal = GetArrayString(tmpVal);
                }
                else
                {
                    retVal = Convert.ToString(val, System.Globalization.CultureInfo.InvariantCulture);
                }
            }

            return retVal;
        }

        /// <summary>
        /// Convert Hex String To Dcc
        /// </summary>
        /// <param name="sHex"></param>
        /// <returns></returns>
        public uint HexStringToDec(string sHex)
        {
            // Each character is weighted by 16 to the power of its distance from the end, so "1A"
            // gives 1 * 16 + 10 = 26. Non-hex characters count as 0 and an empty string gives 0.
            // More than eight characters throw OverflowException because 16^8 does not fit a uint.
            uint val = 0;
            int length = sHex.Length;
            for (int i = 0; i < length; ++i)
            {
                uint c = (uint)HexCharToInt(Convert.ToChar(sHex.Substring(i, 1), CultureInfo.InvariantCulture));
                val += (c * Convert.ToUInt32(Math.Pow(16, length - 1 - i)));
            }

            return val;
        }

        /// <summary>
        /// convert decimal to hex string
        /// </summary>
        /// <param name="ulVal"></param>
        /// <param name="length"></param>
        /// <returns></returns>
        public string ConvertDecToHexString(ulong ulVal, int length)
        {
            StringBuilder sbHex = new StringBuilder();
            ulong tmpVal = ulVal;
            // hex stays 1, so shift is 16 on every pass and each pass peels off the lowest hex
            // digit.
            int hex = 1;
            // The do-while emits at least one digit, so 0 becomes "0".
            do
            {
                int shift = (int)Math.Pow(16, hex);     // a Hex character consist of 4 bits

                int lastChar = (int)(tmpVal % (ulong)shift);
                char character = this.IntToHexChar(lastChar);
                sbHex.Insert(0, character);

                tmpVal /= (ulong)shift;

            }
            while (tmpVal != 0);

            // Pads with leading zeros up to length but never truncates. Example: 300 yields C,
            // then 2, then 1, giving "12C", and length 4 gives "012C".
            while (sbHex.Length < length)
            {
                sbHex.Insert(0, CHAR_0);
            }

            return sbHex.ToString();
        }

        /// <summary>
        /// convert hex string To byte array
        /// </summary>
        /// <param name="shex"></param>
        /// <param name="bDB"></param>
        public void ConvertHexStringToByteArray(string shex, out byte[] bDB)
        {
            // Each pair of characters becomes one byte, and an odd trailing character is ignored,
            // so "1E2" gives the single byte 0x1E.
            bDB = new byte[shex.Length / 2];

            for (int i = 0; i < shex.Length / 2; i++)
            {
                string tempStr = shex.Substring(i * 2, 2);
                CvtHexstringToAByte(tempStr, out bDB[i]);
            }
        }

        /// <summary>
        /// convert byte array To hex string
        /// </summary>
        /// <param name="bBCD"></param>
        /// <returns></returns>
        public string ConvertByteArrayToHexString(byte[] bBCD)
        {
            // Null returns an empty string. Other arrays give two uppercase hex digits per byte,
            // so {0x1E, 0xA0} becomes "1EA0".
            if (bBCD == null)
                return String.Empty;

            StringBuilder sbHex = new StringBuilder();
            int iHigh, iLow;
            char cHigh, cLow;
            try
            {
                for (int i = 0; i < bBCD.Length; i++)
                {
                    iHigh = bBCD[i] / 16;
                    cHigh = this.IntToHexChar(iHigh);

                    iLow = bBCD[i] - iHigh * 16;
                    cLow = this.IntToHexChar(iLow);

                    sbHex.Append(cHigh.ToString()).Append(cLow.ToString());
                }
            }
            catch
            {
                throw new Exception("error");
            }

            return sbHex.ToString();
        }

        /// <summary>
        /// convert value to byte array, the parameter legacyArray is return value which need input from out side
        /// we need that because we need preset some bytes
        /// </summary>
        /// <param name="value"></param>
        /// <param name="legacyArray"></param>
        public void ConvertNum2ByteArray(object value, byte[] legacyArray)
        {
            // Any numeric value is widened to 8 bytes and put in big-endian order before copying,
            // so the low-order bytes sit at the end.
            byte[] tmpArray = BitConverter.GetBytes(Convert.ToInt64(value, CultureInfo.InvariantCulture));
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(tmpArray);
            }

            // CopyArray keeps the low-order bytes that fit. Example: 0x1234 into a 2-byte array
            // writes {0x12, 0x34}; into a 10-byte array it writes 8 bytes at the start and leaves
            // the last 2 as preset.
            this.CopyArray(legacyArray, tmpArray);
        }

        /// <summary>
        /// convert byte array to value
        /// </summary>
        /// <param name="byteArray"></param>
        /// <param name="legacyType"></param>
        /// <returns></returns>
        public object ConvertByteArray2Num(byte[] byteArray, Type legacyType)
        {
            // Cloned because the reversal below would otherwise change the caller's array.
            byteArray = byteArray.Clone() as byte[];

            // The input is read as big-endian. On a little-endian host the reversal puts the least
            // significant byte at index 0, which is why the reads below start there.
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(byteArray);
            }

            if (legacyType == typeof(byte))
            {
                if (byteArray.Length == 0)
                {
                    return (byte)0;
                }

                // Returns the last byte of the original array, which is the lowest-order one; an
                // empty array gives 0.
                return byteArray[BitConverter.IsLittleEndian ? 0 : byteArray.Length - 1];
            }
            else if (legacyType == typeof(sbyte))
            {
                if (byteArray.Length == 0)
                {
                    return (sbyte)0;
                }

                return (sbyte)byteArray[BitConverter.IsLittleEndian ? 0 : byteArray.Length - 1];
            }
            else if (legacyType == typeof(short))
            {
                // Reads the lowest-order bytes on either host. Example: {0x01, 0x02} is reversed
                // to {0x02, 0x01} and reads as 0x0102 = 258. Arrays shorter than the target type
                // throw ArgumentException from BitConverter.
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 2 ? 0 : (byteArray.Length - 2);
                return BitConverter.ToInt16(byteArray, pos);
            }
            else if (legacyType == typeof(ushort))
            {
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 2 ? 0 : (byteArray.Length - 2);
                return BitConverter.ToUInt16(byteArray, pos);
            }
            else if (legacyType == typeof(int))
            {
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 4 ? 0 : (byteArray.Length - 4);
                return BitConverter.ToInt32(byteArray, pos);
            }
            else if (legacyType == typeof(uint))
            {
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 4 ? 0 : (byteArray.Length - 4);
                return BitConverter.ToUInt32(byteArray, pos);
            }
            else if (legacyType == typeof(long))
            {
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 8 ? 0 : (byteArray.Length - 8);
                return BitConverter.ToInt64(byteArray, pos);
            }
            else if (legacyType == typeof(ulong))
            {
                int pos = BitConverter.IsLittleEndian || byteArray.Length <= 8 ? 0 : (byteArray.Length - 8);
                return BitConverter.ToUInt64(byteArray, pos);
            }
            else
            {
                // Types other than the eight integer types give null.
                return null;
            }
        }

        /// <summary>
        /// copy data from source array to dest array according position defined in legacy type
        /// </summary>
        /// <param name="destArray"></param>
        /// <param name="sourceArray"></param>
        private void CopyArray(byte[] destArray, byte[] sourceArray)
        {
            // An empty source leaves destArray untouched.
            if (sourceArray.Length == 0)
            {
                return;
            }

            // A longer destination receives the whole source at its start. Otherwise only the last
            // destArray.Length source bytes are copied.
            if (destArray.Length > sourceArray.Length)
            {
                Array.Copy(sourceArray, 0, destArray, 0, sourceArray.Length);
            }
            else
            {
                Array.Copy(sourceArray, sourceArray.Length - destArray.Length, destArray, 0, destArray.Length);
            }
        }

        /// <summary>
        /// Convert array to display in datatable
        /// exmaple 
        /// { 56, 68 } -> "0X3868"
        /// { {56, 68 }, { 56, 68} } -> "{0X3868, 0X3868}
        /// </summary>
        /// <param name="array"></param>
        /// <returns></returns>
        private string GetArrayString(Array array)
        {
            // A byte array becomes one hex literal. Any other array is listed in braces, recursing
            // into nested arrays, with a comma after every element including the last. Example:
            // new[] { 1, 2 } gives "{1,2,}", and a jagged byte array holding {0x38, 0x44} gives
            // "{0X3844,}".
            byte[] byteArray = array as byte[];
            if (byteArray != null)
            {
                return "0X" + ConvertByteArrayToHexString(byteArray);
            }

            string ret = "{";
            // A multidimensional array is enumerated element by element, so it comes out as one
            // flat list.
            foreach (object outerObj in array)
            {
                Array inner = outerObj as Array;

                if (inner != null)
                {
                    ret += GetArrayString(inner);
                }
                else
                {
                    ret += outerObj.ToString();
                }

                ret += ",";
            }

            ret += "}";

            return ret;
        }

        /// <summary>
        /// Convert single hex character to integer
        /// </summary>
        /// <param name="cHex"></param>
        /// <returns></returns>
        private int HexCharToInt(char cHex)
        {
            int retVal;
            // Upper-casing first lets 'a' to 'f' share the letter branch. Characters outside 0-9
            // and A-F map to 0 instead of throwing.
            char tmp = Convert.ToChar(cHex.ToString().ToUpperInvariant(), CultureInfo.InvariantCulture);
            if (Char.IsDigit(tmp))
            {
                retVal = Convert.ToInt16(tmp.ToString(), CultureInfo.InvariantCulture);
            }
            else if (tmp >= CHAR_A_UPPER && tmp <= CHAR_F_UPPER)
            {
                // 65 is the code of 'A', so 'A' to 'F' give 10 to 15.
                retVal = Convert.ToInt16(tmp) - 65 + DECIMAL;
            }
            else
            {
                retVal = 0;
            }

            return retVal;
        }

        /// <summary>
        /// Convert overrideFrequency get from CP to GUI Frequency.
        /// </summary>
        /// <param name="cpValue"></param>
        /// <param name="kiloHertz">true - KiloHertz, false - Hertz</param>
        /// <returns></returns>
        public double FrequencyConvertFromCP2GUI(object cpValue, bool kiloHertz)
        {
            double returnValue = 0;
            if (cpValue != null)
            {
                double frequency = Convert.ToDouble(cpValue, CultureInfo.InvariantCulture);
                if (kiloHertz)
                {
                    frequency /= 200000;
                }
                else
                {
                    frequency /= 200;
                }

                returnValue = frequency;
            }
            else
            {
                throw new ArgumentException();
            }

            return returnValue;
        }

        /// <summary>
        /// Convert integer to single hex character
        /// </summary>
        /// <param name="iInt"></param>
        /// <returns></returns>
        private char IntToHexChar(int iInt)
        {
            char character = '\0';
            try
            {
                // Values outside 0-15 are clamped to 0 and come out as '0', so an out-of-range
                // digit does not throw.
                if (iInt > 15 || iInt < 0)
                {
                    iInt = 0;
                }

                if (iInt >= 0 && iInt <= 9)
                {
                    character = iInt.ToString(CultureInfo.InvariantCulture)[0];
                }
                else
                {
                    // 10 to 15 map to 'A' to 'F'.
                    character = Convert.ToChar(65 + iInt - DECIMAL);
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return character;
        }

        /// <summary>
        /// Convert the string that combine with a couple of hexadecimal character to byte
        /// For example, the "1E" will be converted as a byte 1E
        /// </summary>
        /// <param name="sHex"></param>
        /// <param name="byteValue"></param>
        private void CvtHexstringToAByte(string sHex, out byte byteValue)
        {
            int retval = 0;
            try
            {
                int len = 0;
                len = sHex.Length;

                int iTmp = 0;
                // Scans from the last character towards the first, weighting each by 16 to the
                // power of its distance from the end. It stops at an 'x' or 'X', so a "0x" prefix
                // is skipped. Example: "0x1E" gives 14 + 1 * 16 = 30, then breaks on 'x'.
                for (int i = len - 1; i >= 0; i--)
                {
                    char cTmp = sHex[i];
                    if (cTmp.Equals(CHAR_X_UPPER) || cTmp.Equals(CHAR_X_LOWER))
                    {
                        break;
                    }

                    switch (cTmp)
                    {
                        case CHAR_A_UPPER:
                        case CHAR_A_LOWER:
                            iTmp = 10;
                            break;

                        case CHAR_B_UPPER:
                        case CHAR_B_LOWER:
                            iTmp = 11;
                            break;

                        case CHAR_C_UPPER:
                        case CHAR_C_LOWER:
                            iTmp = 12;
                            break;

                        case CHAR_D_UPPER:
                        case CHAR_D_LOWER:
                            iTmp = 13;
                            break;

                        case CHAR_E_UPPER:
                        case CHAR_E_LOWER:
                            iTmp = 14;
                            break;

                        case CHAR_F_UPPER:
                        case CHAR_F_LOWER:
                            iTmp = 15;
                            break;

                        default:
                            // Any other character is taken as its offset from '0', with no check
                            // that it is a decimal digit.
                            iTmp = cTmp - CHAR_0;
                            break;
                    }

                    retval += (int)Math.Pow(16, len - i - 1) * iTmp;
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            // The cast keeps only the low 8 bits, so three digits such as "123" (291) give 0x23.
            byteValue = (byte)retval;
        }

        /// <summary>
        /// Convert byte array to integer
        /// </summary>
        /// <param name="uiCPValue"></param>
        /// <param name="bBigEndian"></param>
        /// <returns></returns>
        public int CvtByteArray2Integer(byte[] uiCPValue, bool bBigEndian)
        {
            int ulValue = 0;
            try
            {
                int length = uiCPValue.Length;
                // Big-endian weights byte i by 256^(length - i - 1), little-endian by 256^i.
                // Example: {0x01, 0x02} gives 258 big-endian and 513 little-endian. An empty array
                // gives 0.
                if (bBigEndian)
                {
                    for (int i = 0; i < length; i++)
                    {
                        int temp = uiCPValue[i];
                        ulValue += (int)Math.Pow(UINT_256, length - i - 1) * temp;
                    }
                }
                else
                {
                    for (int i = length - 1; i >= 0; i--)
                    {
                        int temp = uiCPValue[i];
                        ulValue += (int)Math.Pow(UINT_256, i) * temp;
                    }
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return ulValue;
        }

        /// <summary>
        /// Convert integer to byte array
        /// </summary>
        /// <param name="iCPValue"></param>
        /// <param name="iLength"></param>
        /// <param name="bBigEndian"></param>
        /// <returns></returns>
        public byte[] CvtInt2ByteArray(int iCPValue, int iLength, bool bBigEndian)
        {
            byte[] uiCPValue = new byte[iLength];
            try
            {
                // Fills the result from index 0 upward as i counts down. Big-endian divides by
                // 256^i to take the most significant byte first; little-endian takes the remainder
                // mod 256, so the least significant byte lands first. Example: 258 in 2 bytes
                // gives {1, 2} big-endian and {2, 1} little-endian.
                for (int i = iLength - 1; i >= 0; i--)
                {
                    int temp = 0;
                    if (bBigEndian)
                    {
                        temp = iCPValue / checked((int)Math.Pow(256, i));
                        iCPValue = checked(iCPValue - temp * (int)Math.Pow(256, i));
                    }
                    else
                    {
                        temp = checked(iCPValue - (iCPValue / UINT_256) * UINT_256);
                        iCPValue = iCPValue / UINT_256;
                    }

                    // The checked cast rejects digits outside 0-255, so a big-endian value too
                    // large for iLength bytes surfaces as the wrapped Exception. In little-endian
                    // mode, high bytes that do not fit are dropped, so 300 in 1 byte gives {44}.
                    // Big-endian with iLength above 4 also throws, since 256^4 does not fit an
                    // int.
                    uiCPValue[iLength - 1 - i] = checked((byte)temp);
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return uiCPValue;
        }

        /// <summary>
        /// Convert ULONG to byte array
        /// </summary>
        /// <param name="lCPValue"></param>
        /// <param name="iLength"></param>
        /// <param name="bBigEndian"></param>
        /// <returns></returns>
        public byte[] CvtULong2ByteArray(ulong lCPValue, int iLength, bool bBigEndian)
        {
            // Same digit extraction as CvtInt2ByteArray on a ulong. Big-endian with iLength above
            // 8 throws, because 256^8 does not fit a ulong.
            byte[] uiCPValue = new byte[iLength];
            try
            {
                for (int i = iLength - 1; i >= 0; i--)
                {
                    ulong temp = 0;
                    if (bBigEndian)
                    {
                        temp = lCPValue / checked((ulong)Math.Pow(256, i));
                        lCPValue = checked(lCPValue - temp * (ulong)Math.Pow(256, i));
                    }
                    else
                    {
                        temp = checked(lCPValue - ((lCPValue / 256) * 256));
                        lCPValue = lCPValue / 256;
                    }

                    uiCPValue[iLength - 1 - i] = checked((byte)temp);
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return uiCPValue;
        }

        /// <summary>
        /// Convert byte array to unsigned long
        /// </summary>
        /// <param name="uiCPValue"></param>
        /// <param name="bBigEndian"></param>
        /// <returns></returns>
        public ulong CvtByteArray2UInt64(byte[] uiCPValue, bool bBigEndian)
        {
            // Same weighting as CvtByteArray2Integer with ulong arithmetic. Example: {0x01, 0x00,
            // 0x00} gives 65536 big-endian and 1 little-endian.
            ulong lValue = 0;
            try
            {
                int length = uiCPValue.Length;
                if (bBigEndian)
                {
                    for (int i = 0; i < length; i++)
                    {
                        ulong temp = uiCPValue[i];
                        lValue += (ulong)Math.Pow(256, length - i - 1) * temp;
                    }
                }
                else
                {
                    for (int i = length - 1; i >= 0; i--)
                    {
                        ulong temp = uiCPValue[i];
                        lValue += (ulong)Math.Pow(256, i) * temp;
                    }
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return lValue;
        }

        /// <summary>
        /// Convert byte array to string
        /// </summary>
        /// <param name="arCPValue"></param>
        /// <returns></returns>
        public string CvtByteArray2String(byte[] arCPValue)
        {
            StringBuilder sbTmp = new StringBuilder();
            sbTmp.Remove(0, sbTmp.Length);

            // Stops at the first zero byte, as with a C string, and maps each byte to the char
            // with the same code. Example: {0x41, 0x42, 0x00, 0x43} gives "AB".
            for (int i = 0; i < arCPValue.Length; i++)
            {
                if (Convert.ToInt32(arCPValue[i]) == 0)
                {
                    break;
                }
                else
                {
                    char ch = (char)arCPValue[i];
                    sbTmp.Append(ch);
                }
            }

            return sbTmp.ToString();
        }

        /// <summary>
        /// Convert string to byte array
        /// </summary>
        /// <param name="sGUIValue"></param>
        /// <param name="iLength"></param>
        /// <returns></returns>
        public byte[] CvtString2ByteArray(string sGUIValue, int iLength)
        {
            char ch;
            byte[] ucTmp = new byte[iLength];

            // Truncates to iLength characters or pads with zero bytes, and each char keeps only
            // its low 8 bits. Example: "AB" with length 4 gives {0x41, 0x42, 0, 0}.
            for (int i = 0; i < iLength; i++)
            {
                if (i < sGUIValue.Length)
                {
                    ch = sGUIValue[i];
                }
                else
                {
                    ch = '\0';
                }

                ucTmp[i] = (byte)ch;
            }

            return ucTmp;
        }

        /// <summary>
        /// Convert BCD string to byte array
        /// </summary>
        /// <param name="sBCDText"></param>
        /// <param name="iLength"></param>
        /// <returns></returns>
        public byte[] CvtBCD2ByteArray(string sBCDText, int iLength)
        {
            byte[] dbBCD = new byte[iLength];

            try
            {
                int iLen = sBCDText.Length;
                // Right-pads the text with '0' to two digits per output byte. Longer text is not
                // shortened, and characters past 2 * iLength are never read.
                for (int iIndex = iLen; iIndex < 2 * iLength; iIndex++)
                {
                    sBCDText += STR_0;
                }

                iLen = 2 * iLength;
                byte byteBCD = 0;
                // The substring start works out to 2 * (iLength - 1 - iIndex), so pairs are taken
                // left to right into bytes 0, 1 and so on. Example: "123" with length 2 becomes
                // "1230", then {0x12, 0x30}.
                for (int iIndex = iLength - 1; iIndex >= 0; iIndex--)
                {
                    this.CvtHexstringToAByte(sBCDText.Substring(iLen - iIndex * 2 - 2, 2), out byteBCD);
                    dbBCD[iLength - 1 - iIndex] = byteBCD;
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return dbBCD;
        }

        /// <summary>
        /// Convert byte array to BCD string
        /// </summary>
        /// <param name="bBCD"></param>
        /// <returns></returns>
        public string CvtByteArray2BCD(byte[] bBCD)
        {
            StringBuilder sbBCD = new StringBuilder();
            sbBCD.Remove(0, sbBCD.Length);

            try
            {
                int iHigh, iLow;
                // Same two-digit output as ConvertByteArrayToHexString, except a null array is not
                // special-cased and ends up as the wrapped Exception.
                for (int i = 0; i < bBCD.Length; i++)
                {
                    iHigh = bBCD[i] / 16;
                    iLow = bBCD[i] - iHigh * 16;
                    sbBCD.Append(this.IntToHexChar(iHigh).ToString());
                    sbBCD.Append(this.IntToHexChar(iLow).ToString());
                }
            }
            catch
            {
                throw new Exception("Data Convert error");
            }

            return sbBCD.ToString();
        }

        public void ConvertStringToAsciiBytes(string masterKey, out byte[] masterKeyInBytes)
        {
            // Encoding.ASCII replaces characters above 127 with '?', so non-ASCII text is not
            // preserved.
            masterKeyInBytes = Encoding.ASCII.GetBytes(masterKey);
        }
    }
}
