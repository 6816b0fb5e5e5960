/*
 * Holds a reader's serial settings (port name, baud rate, parity, stop bits, byte size, reader
 * type and a button flag) and saves or loads them as a fixed binary record in BTReaderSettings.dat
 * beside the executing assembly. The port name lives in a 64-element sbyte buffer kept
 * zero-terminated; Port and B_Port are two views of it, one as a string and one as raw bytes.
 * ReadBTReaderSettings and WriteBTReaderSettings must use the same field order, and a failed read
 * rewrites the file from the current values.
 */
using System;

namespace BTReaderInterface
{
    /// <summary>
    /// The file format below is produced by hand with BinaryWriter and BinaryReader, so this
    /// attribute plays no part in BTReaderSettings.dat.
    /// </summary>
    [Serializable()]
    public class BTReaderSetting
    {
        /// <summary>
        /// These fields have no initializer, so parity and stop bits start at 0 and the button flag
        /// starts false.
        /// </summary>
        private sbyte nParity;
        private sbyte nStopBits;
        private bool nActiveButton;

        public String Port
        {
            // Builds the string up to the first zero, one char per sbyte; if there is no zero, all
            // 64 elements are read. A negative element would make Convert.ToChar throw.
            get
            {
                String sTemp = "";
                for (int i = 0; i < nPort.Length; i++)
                {
                    if (nPort[i] == 0)
                        break;
                    sTemp += Convert.ToChar(nPort[i]);
                }
                return sTemp;
            }

            set
            {
                // Null leaves the buffer unchanged. At most 63 characters are copied so that an
                // element is left for the terminator. "COM3" fills elements 0 to 3 and sets
                // element 4 to 0, while a 70-character string stops at i = 63 and is cut to 63.
                // Convert.ToSByte throws for characters above 127.
                if (value != null)
                {
                    int i;
                    for (i = 0; i < value.Length; i++)
                    {
                        if (i >= nPort.Length - 1)
                            break;
                        nPort[i] = Convert.ToSByte(value[i]);
                    }
                    // i equals the copied count here, so the name is always terminated. An empty
                    // string sets element 0 to 0 and Port then returns "". Bytes after the
                    // terminator keep their old content; Port ignores them, and
                    // WriteBTReaderSettings saves zeros in their place.
                    nPort[i] = 0;
                }
            }
        }

        public sbyte[] B_Port
        {
            // Returns the internal array itself, so writes through the returned reference change
            // the stored port.
            get { return nPort; }

            // Copies until a zero or 63 elements, whichever comes first, then terminates. The
            // incoming array is not kept, so later changes to it have no effect.
            set
            {
                if (value != null)
                {
                    int i;
                    for (i = 0; i < value.Length; i++)
                    {
                        if (i >= nPort.Length - 1)
                            break;
                        if (value[i] == 0)
                            break;
                        nPort[i] = value[i];
                    }
                    nPort[i] = 0;
                }
            }
        }

        public uint ReaderTyp
        {
            get { return nReaderTyp; }
            set { nReaderTyp = value; }
        }

        public uint Baudrate
        {
            get { return nBaudrate; }
            set { nBaudrate = value; }
        }

        public sbyte Parity
        {
            get { return nParity; }
            set { nParity = value; }
        }

        public sbyte StopBits
        {
            get { return nStopBits; }
            set { nStopBits = value; }
        }

        public sbyte ByteSize
        {
            get { return nByteSize; }
            set { nByteSize = value; }
        }

        public Boolean ActiveButton
        {
            get { return nActiveButton; }
            set { nActiveButton = value; }
        }

        /// <summary>
        /// Initialized before any constructor body runs even though it is declared after the
        /// properties. The size of 64 fixes both the maximum name length (63) and the size of the
        /// port block in the file.
        /// </summary>
        private sbyte[] nPort = new sbyte[64];
        private UInt32 nBaudrate = 9600;
        private sbyte nByteSize = 8;
        private UInt32 nReaderTyp = 1;

        /// <summary>
        /// Reads a 76-byte record in the order WriteBTReaderSettings writes it: 1 bool byte, 64
        /// port bytes, a 4-byte baud rate, single bytes for byte size, parity and stop bits, and a
        /// 4-byte reader type.
        /// </summary>
        public void ReadBTReaderSettings()
        {
            System.IO.FileStream fs = null;
            String filePath = GetFilePath();
            try
            {
                // Open the file containing the data that you want to read.
                fs = new System.IO.FileStream(filePath, System.IO.FileMode.Open);

                using (fs)
                {
                    System.IO.BinaryReader reader = new System.IO.BinaryReader(fs);

                    // Read the BTReaderSetting fields from the file.
                    BTReaderSetting tmp = new BTReaderSetting();
                    // Values go into a temporary object first, so if a short file makes a read
                    // throw, none of this instance's fields have changed yet.
                    tmp.ActiveButton = reader.ReadBoolean();
                    sbyte[] port = new sbyte[nPort.Length];
                    for (int i = 0; i < port.Length; i++)
                        port[i] = reader.ReadSByte();
                    tmp.B_Port = port;
                    tmp.Baudrate = reader.ReadUInt32();
                    tmp.ByteSize = reader.ReadSByte();
                    tmp.Parity = reader.ReadSByte();
                    tmp.StopBits = reader.ReadSByte();
                    tmp.ReaderTyp = reader.ReadUInt32();

                    // use result
                    nActiveButton = tmp.ActiveButton;
                    // Goes through the B_Port setter, which copies the bytes into this instance's
                    // own buffer and re-terminates them.
                    B_Port = tmp.B_Port;
                    nBaudrate = tmp.Baudrate;
                    nByteSize = tmp.ByteSize;
                    nParity = tmp.Parity;
                    nStopBits = tmp.StopBits;
                    nReaderTyp = tmp.ReaderTyp;
                }   // ends using
            } //try
            catch (Exception ex)
            {
                Console.WriteLine("Failed to deserialize. Reason: " + ex.Message);
                // Any failure, including a missing file under FileMode.Open or a truncated one,
                // rewrites the file from the current field values, which are the initializer
                // values if nothing was loaded before.
                WriteBTReaderSettings();
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }
        }

        /// <summary>
        /// Returns false if creating or writing the file throws. FileMode.Create replaces any
        /// existing file, so a failure partway can leave a short file that the next read rejects
        /// and overwrites.
        /// </summary>
        public Boolean WriteBTReaderSettings()
        {
            Boolean ret = true;
            System.IO.FileStream fs = null;
            try
            {
                // Open the file that the data is written to.
                fs = new System.IO.FileStream(GetFilePath(), System.IO.FileMode.Create);

                using (fs)
                {
                    System.IO.BinaryWriter writer = new System.IO.BinaryWriter(fs);
                    // The fresh instance's port buffer starts as zeros and the B_Port setter
                    // copies only up to the terminator, so everything after the name is saved as
                    // zeros.
                    BTReaderSetting btrs = new BTReaderSetting();
                    btrs.ActiveButton = nActiveButton;
                    btrs.B_Port = B_Port;
                    btrs.Baudrate = nBaudrate;
                    btrs.ByteSize = nByteSize;
                    btrs.Parity = nParity;
                    btrs.StopBits = nStopBits;
                    btrs.ReaderTyp = nReaderTyp;

                    // Write the BTReaderSettings.
                    writer.Write(btrs.ActiveButton);
                    sbyte[] port = btrs.B_Port;
                    // All 64 elements are written, so the record length does not depend on the
                    // port name.
                    for (int i = 0; i < port.Length; i++)
                        writer.Write(port[i]);
                    writer.Write(btrs.Baudrate);
                    writer.Write(btrs.ByteSize);
                    writer.Write(btrs.Parity);
                    writer.Write(btrs.StopBits);
                    writer.Write(btrs.ReaderTyp);
                    writer.Flush();
                } //using
            } //try
            catch (Exception ex)
            {
                Console.WriteLine("Failed to serialize. Reason: " + ex.Message);
                ret = false;
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }
            return ret;
        }

        /// <summary>
        /// Joins the executing assembly's directory, a backslash and the file name, so the file
        /// lives beside the assembly and saving needs write access to that folder.
        /// </summary>
        private String GetFilePath()
        {
            String fileName = "BTReaderSettings.dat";
            String tmpPath = "";
            tmpPath = System.IO.Path.GetDirectoryName(
                   System.Reflection.Assembly.GetExecutingAssembly().Location);
            tmpPath = tmpPath + "\\" + fileName;

            return tmpPath;
        }
    }
}
