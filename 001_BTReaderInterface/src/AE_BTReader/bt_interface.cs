/*
 * Declares managed entry points into two native libraries for a serial-connected reader.
 * BTInterface.dll handles the port link and line signals, and BTReader.dll handles the tag,
 * barcode and ID-decoding commands. BI_Open returns the IntPtr handle that every call except the
 * HF helpers takes as hDev, so it must succeed before any of them, and BI_Close takes that same
 * handle at the end. The reader classes are static groupings of extern methods with no state of
 * their own. Output buffers are caller-allocated arrays that the native code fills, usually paired
 * with an int giving their capacity.
 */
using System;
using System.Runtime.InteropServices;

namespace AE_BTReader
{
    /// <summary>
    /// Port-level calls into BTInterface.dll. Because SetLastError is set,
    /// Marshal.GetLastWin32Error can be read right after a call to get the native error the call
    /// left behind.
    /// </summary>
    public class BT_Interface
    {
        /// <summary>
        /// Only a pointer to cPort reaches the native side, not its length, so any end marker must
        /// lie inside the array. BTReaderSetting.B_Port keeps a zero after the name in a 64-element
        /// sbyte array. nBaud, nParity, nStopBits and nByteSize have the same types as that class's
        /// Baudrate, Parity, StopBits and ByteSize. The returned IntPtr is the device handle for
        /// all later calls.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern IntPtr BI_Open(sbyte[] cPort, uint nBaud, sbyte nParity, sbyte nStopBits, sbyte nByteSize);

        /// <summary>
        /// The IntPtr is passed by value, so the caller's variable still holds the old handle after
        /// this call and must not be reused for device calls.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_Close(IntPtr hDev);

        /// <summary>
        /// The power and LED switches take a byte flag by value. The int result is the native
        /// return code, which is left for the caller to check.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_SwitchPowerOnOff(IntPtr hDev, byte cToggle);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_SwitchLEDOnOff(IntPtr hDev, byte cToggle);

        /// <summary>
        /// This and the status queries after it take only the handle and report through the int
        /// return value. Nothing is written back into managed memory.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_GetActiveDevice(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_IsButtonPushed(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_IsDeviceConnected(IntPtr hDev);

        /// <summary>
        /// ucByte is an sbyte, so byte values above 127 must be passed in their negative form. For
        /// example, 0xAA is unchecked((sbyte)0xAA), which is -86.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_WriteCommByte(IntPtr hDev, sbyte ucByte);

        /// <summary>
        /// buffer is a blittable sbyte array, so it is pinned and passed as a pointer for the call.
        /// size tells the native side how many bytes to send and should not exceed buffer.Length,
        /// since the array's own length is not passed.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_SendData(IntPtr hDev, sbyte[] buffer, int size);

        /// <summary>
        /// buffer is pinned during the call, so bytes the native code writes into it are visible in
        /// the array afterwards. limit is the only capacity the native side sees and should not
        /// exceed buffer.Length.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_ReadData(IntPtr hDev, sbyte[] buffer, int limit);

        /// <summary>
        /// The character comes back in the int return value; no buffer is involved.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_ReadChar(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_ClearCom(IntPtr hDev);

        /// <summary>
        /// iMode here, and the iToggle of the DTR and RTS setters below, are plain ints passed by
        /// value. The DSR, CTS and DCD getters return the line state as an int.
        /// </summary>
        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_ChangeRTS(IntPtr hDev, int iMode);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_GetDSRSignal(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_GetCTSSignal(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_GetDCDSignal(IntPtr hDev);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_SetDTRSignal(IntPtr hDev, int iToggle);

        [DllImport("BTInterface.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int BI_SetRTSSignal(IntPtr hDev, int iToggle);
    }

    /// <summary>
    /// Tag commands in BTReader.dll that address the reader by both the device handle and iBusadr.
    /// Results come back either through pinned byte arrays or through ref parameters.
    /// </summary>
    public class FR_1356Reader
    {
        /// <summary>
        /// sData receives the inventory result, up to iDatalen bytes. iTagCount is passed by
        /// reference, so the native code writes the count into the caller's variable; being ref
        /// rather than out, the variable must be assigned before the call.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_Inventory(IntPtr hDev, int iBusadr,
                                      byte cMode, int iMaxwaitTime,
                                      byte[] sData, int iDatalen, ref int iTagCount);

        /// <summary>
        /// iNumberOfBlock and iBlockSize are ref, so the native side can update the caller's
        /// values. sdata must have room for iDataLen bytes. cTagID is passed as a pointer only, so
        /// its size is fixed by the caller.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_ReadBlocks(IntPtr hDev, int iBusadr,
                                      byte[] cTagID, int iMaxWaitTime,
                                      byte ucMode, int iFirstBlock,
                                      ref int iNumberOfBlock, byte[] sdata,
                                      int iDataLen, ref int iBlockSize);

        /// <summary>
        /// Unlike FR_ReadBlocks, the block count and block size are passed by value here, so only
        /// the int result comes back. sData supplies iDataLen bytes to write.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_WriteBlocks(IntPtr hDev, int iBusadr,
                                       byte[] cTagID, int iMaxWaitTime,
                                       byte ucMode, int iFirstBlock,
                                       int iNumberOfBlock, int iBlockSize,
                                       byte[] sData, int iDataLen);

        /// <summary>
        /// ucIsoError is a ref byte, giving the native code a second output next to the int return
        /// value.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_Select(IntPtr hDev, int iBusadr,
                                      byte[] cID, ref byte ucIsoError);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_RFOffOn(IntPtr hDev, int iBusadr, byte ucRF);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_RFReset(IntPtr hDev, int iBusadr);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_CPUReset(IntPtr hDev, int iBusadr);

        /// <summary>
        /// usKey is passed as a pointer with no length, so its expected size is set by the native
        /// side. FR_MifareAuthent takes the same ucKeyTyp and ucKeyadr pair.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_MifareWriteReaderKeys(IntPtr hDev,
                                      int iBusadr, byte ucKeyTyp, byte ucKeyadr, byte[] usKey);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_MifareAuthent(IntPtr hDev, int iBusadr,
                                      byte ucKeyTyp, byte ucKeyadr, byte ucDBAdr);

        /// <summary>
        /// ucReqLength is a byte, so a single request can be at most 255 bytes long. pucResLength
        /// is an array rather than a ref byte, so the response length comes back through the array
        /// the caller passes.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_ISO14443ATransparentCommand(IntPtr hDev,
                                      int iBusadr, byte ucMode, byte ucRSPLength,
                                      byte ucTimeOut, byte ucCRCInfo, byte[] usRequest,
                                      byte ucReqLength, byte[] usRespOut,
                                      int iRespOutLength, byte[] pucResLength);

        /// <summary>
        /// Here the request size is an int, so the signature puts no 255-byte cap on it. There is
        /// no separate output for the response length.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int FR_ISO14443BTransparentCommand(IntPtr hDev,
                                      int iBusadr, byte ucRSPLength,
                                      byte ucTimeOut, byte ucFrame, byte ucCRCInfo,
                                      byte[] usRequest, int iRequestSize,
                                      byte[] usRespOut, int iRespOutLength);
    }

    /// <summary>
    /// Barcode scanner commands; each takes the device handle plus its own by-value arguments or
    /// output buffer.
    /// </summary>
    public class BCR_BarCodeReader
    {
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_SetParam(IntPtr hDev, byte cValue);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_Init(IntPtr hDev);

        /// <summary>
        /// sData is filled with up to iDataLength bytes of scan result. iScanTime is passed
        /// straight through to the native code.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_Scan(IntPtr hDev, int iScanTime, byte[] sData, int iDataLength);

        /// <summary>
        /// cParamValue is ref, so it must be initialized before the call and receives the value for
        /// the parameter named by cParam.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_GetParam(IntPtr hDev, byte cParam, ref byte cParamValue);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_SetAIM(IntPtr hDev, byte cOnOff);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            BCR_SetDefault(IntPtr hDev);
    }

    /// <summary>
    /// TR_InitReader takes only the handle, and TR_ReadTag fills cTag up to iBufLength.
    /// </summary>
    public class TR_TrovanReader
    {
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TR_InitReader(IntPtr hDev);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TR_ReadTag(IntPtr hDev, sbyte[] cTag, int iBufLength);
    }

    /// <summary>
    /// Low-frequency tag commands grouped by name prefix (Titan, HitagS, Hitag2, Q5). Inputs such
    /// as passwords and block data are sbyte arrays with no length argument, so they must be at
    /// least as long as the native side reads. Outputs use a buffer followed by iBufLength.
    /// </summary>
    public class TE_MT00_125KHzReader
    {
        /// <summary>
        /// iBitLength is separate from iBufLength, so the buffer capacity and the requested ID bit
        /// length are independent values.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_UniqueReadID(IntPtr hDev, sbyte[] cTag, int iBufLength, int iBitLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_FDXBReadID(IntPtr hDev, sbyte[] cTag, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_TitanLogin(IntPtr hDev, sbyte[] cPassword);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_TitanWritePassword(IntPtr hDev, sbyte[] cOldPass, sbyte[] cNewPass);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_TitanWriteBlock(IntPtr hDev, int iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_TitanReadBlock(IntPtr hDev, int iAddress, sbyte[] cTag, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_TitanReset(IntPtr hDev);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_HitagSReadIDAndSelect(IntPtr hDev, sbyte[] cTag, int iBufLength);

        /// <summary>
        /// lRandom and lSecret are 32-bit values passed by value. The response lands in cData,
        /// limited by iBufLength.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_HitagSChallenge(IntPtr hDev, UInt32 lRandom, UInt32 lSecret, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_HitagSReadPage(IntPtr hDev, UInt32 iAddress, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_HitagSWritePage(IntPtr hDev, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_HitagSQuiet(IntPtr hDev);

        /// <summary>
        /// cPRN is an input array with no length argument; iSecret is a 32-bit value passed by
        /// value.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Hitag2AuthCryptoMode(IntPtr hDev, sbyte[] cPRN, UInt32 iSecret, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Hitag2AuthPasswordMode(IntPtr hDev, sbyte[] cPass, UInt32 iPar2, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Hitag2ReadPage(IntPtr hDev, UInt32 iAddress, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Hitag2WritePage(IntPtr hDev, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Hitag2Halt(IntPtr hDev);

        /// <summary>
        /// The four Q5 write variants differ only in whether a cPass array comes first and whether
        /// the name ends in Lock. All of them pass iAddress as UInt32 and the data as a length-less
        /// sbyte array.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5WriteBlock(IntPtr hDev, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5WriteBlockWithPass(IntPtr hDev, sbyte[] cPass, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5WriteBlockAndLock(IntPtr hDev, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5WriteBlockWithPassAndLock(IntPtr hDev, sbyte[] cPass, UInt32 iAddress, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5ReadBlock(IntPtr hDev, UInt32 iAddress, sbyte[] cData, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TE_Q5ReadBlockWithPass(IntPtr hDev, sbyte[] cPass, UInt32 iAddress, sbyte[] cData, int iBufLength);
    }

    /// <summary>
    /// TI_ReadID and TI_ReadMPTPage use byte arrays for output, while the write calls use sbyte
    /// arrays. Data read here therefore needs converting before it can be passed to a write.
    /// </summary>
    public class TI_MicroReader
    {
        /// <summary>
        /// iIDLength and iTrType are ref, so the native side writes the ID length and a type value
        /// back into the caller's variables.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TI_ReadID(IntPtr hDev, byte[] cTag, int iBufLength, ref int iIDLength, ref int iTrType);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TI_WriteRWTag(IntPtr hDev, sbyte[] cData, int iBufLength);

        /// <summary>
        /// iMesLength is ref and separate from iBufLength, so the native side can report a length
        /// different from the buffer capacity.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TI_ReadMPTPage(IntPtr hDev, byte[] cData, int iBufLength, ref int iMesLength, int iPage);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TI_WriteMPTPage(IntPtr hDev, sbyte[] cData, int iBufLength, int iPage);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            TI_LockMPTPage(IntPtr hDev, int iPage);
    }

    /// <summary>
    /// Commands for another low-frequency reader family, each taking the device handle. ID,
    /// version, select and block reads use an sbyte buffer bounded by the int that follows it.
    /// </summary>
    public class AC_MT03_125KHzReader
    {
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_ReadID(IntPtr hDev, sbyte[] cTag, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_Reset(IntPtr hDev);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_SetTagType(IntPtr hDev, sbyte cType);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_GetVersion(IntPtr hDev, sbyte[] cVersion, int iLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_Select(IntPtr hDev, sbyte[] cTag, int iLength);

        /// <summary>
        /// cPassword is passed with no length, like the password in TE_TitanLogin.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_Login(IntPtr hDev, sbyte[] cPassword);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_ReadBlock(IntPtr hDev, int iBlockNumber, sbyte[] cData, int iLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_WriteBlock(IntPtr hDev, int iBlockNumber, sbyte[] cData);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_AntennaPowerOnOff(IntPtr hDev, int iSwitch);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            AC_LockPage(IntPtr hDev, int iPage);
    }

    /// <summary>
    /// Decoding helpers that take no device handle. Each reads a structure already obtained from a
    /// reader and returns a manufacturer code through a ref UInt32, plus an individual code.
    /// </summary>
    public class HF_HelpFunctions
    {
        /* helping functions for 134,2 kHz RFID*/
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_GetISO11784Code(sbyte[] sStructure, ref UInt32 plManufacturerCode, sbyte[] sIndividualCode, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_GetIndustryCode(sbyte[] sStructure, ref UInt32 plManufacturerCode, sbyte[] sIndividualCode, int iBufLength);

        /// <summary>
        /// The BDE variants return both codes as ref UInt32 values instead of writing the
        /// individual code into a buffer, so they need no length argument.
        /// </summary>
        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_GetBDECode(sbyte[] sStructure, ref UInt32 plManufacturerCode, ref UInt32 plIndividualCode);

        /* helping functions for 134,2 kHz Multiple Tag Reader (TR0001) and Titan RFID rewritable tags*/
        /* Needs a command response from Titan,MPT or AQ Tag class */

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_TiGetISO11784Code(sbyte[] sStructure, ref UInt32 plManufacturerCode, sbyte[] sIndividualCode, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_TiGetIndustryCode(sbyte[] sStructure, ref UInt32 plManufacturerCode, sbyte[] sIndividualCode, int iBufLength);

        [DllImport("BTReader.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int
            HF_TiGetBDECode(sbyte[] sStructure, ref UInt32 plManufacturerCode, ref UInt32 plIndividualCode);
    }
}
