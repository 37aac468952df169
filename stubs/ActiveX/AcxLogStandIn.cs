// Stand-in for the CSV log ActiveX control, which needs COM. It writes the file for the members
// that the program calls; the others throw NotSupportedException.
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using ACXLOGLib;

namespace ActiveX
{
    [Guid("4E03C506-6A55-11D2-9F12-00804C0C0E1D")]
    public class AcxLogStandIn : _DAcxLog
    {
        private const short ERR_NO_FILE_NAME = 1;
        private const short ERR_CANNOT_WRITE = 2;
        private const short ERR_NOT_STARTED = 3;

        private StreamWriter writer;

        public string FileName { get; set; }
        public short BlockDataColumn { get; set; }
        public int BlockDataCount { get; set; }

        /// <summary>
        /// Creates FileName, or empties it.
        /// </summary>
        public short Start()
        {
            Stop();
            if (string.IsNullOrEmpty(FileName))
                return ERR_NO_FILE_NAME;
            try
            {
                writer = new StreamWriter(FileName, false);
            }
            catch (Exception)
            {
                return ERR_CANNOT_WRITE;
            }
            return 0;
        }

        /// <summary>
        /// Writes the first BlockDataCount values, BlockDataColumn of them to a line, separated by
        /// commas.
        /// </summary>
        public short WriteBlockData(object Data)
        {
            if (writer == null)
                return ERR_NOT_STARTED;

            Array values = (Array)Data;
            for (int i = 0; i < BlockDataCount; i++)
            {
                writer.Write(Convert.ToString(values.GetValue(i), CultureInfo.InvariantCulture));
                writer.Write((i + 1) % BlockDataColumn == 0 || i + 1 == BlockDataCount ? writer.NewLine : ",");
            }
            return 0;
        }

        public short Stop()
        {
            if (writer != null)
                writer.Dispose();
            writer = null;
            return 0;
        }

        bool _DAcxLog.ShowProperty() { throw new NotSupportedException(); }
        short _DAcxLog.WriteLineData(object Data) { throw new NotSupportedException(); }
        string _DAcxLog.GetErrorString(short ErrorCode) { throw new NotSupportedException(); }
        void _DAcxLog.AboutBox() { throw new NotSupportedException(); }
    }
}
