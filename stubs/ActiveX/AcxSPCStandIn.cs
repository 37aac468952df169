// Stand-in for the statistics ActiveX control, which needs COM. It does the real work for the
// members that the program calls; the others throw NotSupportedException.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using ACXSPCLib;

namespace ActiveX
{
    [Guid("FCF7B646-468A-11D3-A633-004033AAF1A6")]
    public class AcxSPCStandIn : _DAcxSPC, IEventSource
    {
        private const short ERR_NOT_ARRAY = 1;
        private const short ERR_TOO_FEW = 2;

        private readonly List<_DAcxSPCEvents> sinks = new List<_DAcxSPCEvents>();
        private double[] values = new double[0];

        IList IEventSource.Sinks
        {
            get { return sinks; }
        }

        public int DataPointNumber { get; set; }
        public float MaximumRange { get; set; }
        public float MinimumRange { get; set; }
        public short SeparateNumber { get; set; }
        public int AcxSPCID { get; set; }

        /// <summary>
        /// Takes the first DataPointNumber values of a numeric array.
        /// </summary>
        public short SetDataValue(object vInData)
        {
            Array data = vInData as Array;
            if (data == null)
                return Fail(ERR_NOT_ARRAY);
            if (data.Length < DataPointNumber)
                return Fail(ERR_TOO_FEW);

            values = new double[DataPointNumber];
            for (int i = 0; i < values.Length; i++)
                values[i] = Convert.ToDouble(data.GetValue(i));
            return 0;
        }

        public float GetAverageData()
        {
            return (float)values.Average();
        }

        public float GetMaximumData()
        {
            return (float)values.Max();
        }

        public float GetMinimumData()
        {
            return (float)values.Min();
        }

        /// <summary>
        /// The population standard deviation: divided by the number of values.
        /// </summary>
        public float GetStdDevData()
        {
            double average = values.Average();
            return (float)Math.Sqrt(values.Sum(v => (v - average) * (v - average)) / values.Length);
        }

        public float GetSumData()
        {
            return (float)values.Sum();
        }

        /// <summary>
        /// Gives the counts of the SeparateNumber - 1 classes between SeparateNumber equally spaced
        /// boundaries from MinimumRange to MaximumRange. A class holds its lower boundary, the last
        /// one its upper boundary too. Values outside the range are counted for RangeOverHistogram.
        /// </summary>
        public short GetHistogramDataEx(ref object vOutData)
        {
            int[] counts = new int[SeparateNumber - 1];
            double width = (MaximumRange - MinimumRange) / (double)counts.Length;
            int above = 0;
            int below = 0;

            foreach (double v in values)
            {
                if (v > MaximumRange)
                    above++;
                else if (v < MinimumRange)
                    below++;
                else
                    counts[Math.Min((int)((v - MinimumRange) / width), counts.Length - 1)]++;
            }
            vOutData = counts;
            if (above + below > 0)
            {
                foreach (_DAcxSPCEvents sink in sinks.ToArray())
                    sink.RangeOverHistogram(above, below);
            }
            return 0;
        }

        public string GetErrorString(short sErrorCode)
        {
            switch (sErrorCode)
            {
                case ERR_NOT_ARRAY:
                    return "The data is not an array.";
                case ERR_TOO_FEW:
                    return "The data holds fewer values than DataPointNumber.";
                default:
                    return "Unknown error code.";
            }
        }

        private short Fail(short code)
        {
            foreach (_DAcxSPCEvents sink in sinks.ToArray())
                sink.OnError(code);
            return code;
        }

        short _DAcxSPC.GetHistogramData(object vOutData) { throw new NotSupportedException(); }
        bool _DAcxSPC.ShowProperty() { throw new NotSupportedException(); }
        short _DAcxSPC.GetHistogramDataInLONG(ref int OutData) { throw new NotSupportedException(); }
        int _DAcxSPC.GetMaximumDataEx(int StartIndexNumber, ref float MaximumValue, ref int MaximumIndexNumber) { throw new NotSupportedException(); }
        int _DAcxSPC.GetMinimumDataEx(int lStartIndexNumber, ref float fMinimumValue, ref int lMinimumIndexNumber) { throw new NotSupportedException(); }
        float _DAcxSPC.get__Value(int lArrayNumber) { throw new NotSupportedException(); }
        void _DAcxSPC.set__Value(int lArrayNumber, float p1) { throw new NotSupportedException(); }
        void _DAcxSPC.AboutBox() { throw new NotSupportedException(); }
    }
}
