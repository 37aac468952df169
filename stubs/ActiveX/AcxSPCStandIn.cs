// Stand-in for the statistics ActiveX control, which needs COM. It does the real work for every
// member of the control's interface.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ACXSPCLib;

namespace ActiveX
{
    [Guid("FCF7B646-468A-11D3-A633-004033AAF1A6")]
    public class AcxSPCStandIn : _DAcxSPC, IEventSource
    {
        private const short ERR_NOT_ARRAY = 1;
        private const short ERR_TOO_FEW = 2;
        private const short ERR_START_INDEX = 3;
        private const short ERR_ARRAY_TOO_SMALL = 4;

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
        /// The value at lArrayNumber, counted from 0.
        /// </summary>
        public float get__Value(int lArrayNumber)
        {
            return (float)values[lArrayNumber];
        }

        public void set__Value(int lArrayNumber, float p1)
        {
            values[lArrayNumber] = p1;
        }

        /// <summary>
        /// The largest of the values from StartIndexNumber on, and the index where it first occurs.
        /// </summary>
        public int GetMaximumDataEx(int StartIndexNumber, ref float MaximumValue, ref int MaximumIndexNumber)
        {
            return FindFrom(StartIndexNumber, 1, ref MaximumValue, ref MaximumIndexNumber);
        }

        public int GetMinimumDataEx(int lStartIndexNumber, ref float fMinimumValue, ref int lMinimumIndexNumber)
        {
            return FindFrom(lStartIndexNumber, -1, ref fMinimumValue, ref lMinimumIndexNumber);
        }

        public short GetHistogramDataEx(ref object vOutData)
        {
            vOutData = CountHistogram();
            return 0;
        }

        /// <summary>
        /// Writes the counts into the numeric array that the caller passes in.
        /// </summary>
        public short GetHistogramData(object vOutData)
        {
            Array data = vOutData as Array;
            if (data == null)
                return Fail(ERR_NOT_ARRAY);
            if (data.Length < SeparateNumber)
                return Fail(ERR_ARRAY_TOO_SMALL);

            int[] counts = CountHistogram();
            for (int i = 0; i < counts.Length; i++)
                data.SetValue(Convert.ChangeType(counts[i], data.GetType().GetElementType()), i);
            return 0;
        }

        /// <summary>
        /// Writes the counts from the location of OutData on, as the control does through a pointer:
        /// the caller passes the first element of an Integer array with room for all of them.
        /// </summary>
        public unsafe short GetHistogramDataInLONG(ref int OutData)
        {
            int[] counts = CountHistogram();
            fixed (int* p = &OutData)
            {
                for (int i = 0; i < counts.Length; i++)
                    p[i] = counts[i];
            }
            return 0;
        }

        /// <summary>
        /// The control's property page: the five properties in a grid, closed with OK.
        /// </summary>
        public bool ShowProperty()
        {
            using (Form page = new Form())
            {
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                page.Text = "AcxSPC";
                page.Controls.Add(new PropertyGrid { SelectedObject = this, Dock = DockStyle.Fill });
                page.Controls.Add(ok);
                page.AcceptButton = ok;
                page.ShowDialog();
            }
            return true;
        }

        public void AboutBox()
        {
            MessageBox.Show("Stand-in for the AcxSPC statistics control.", "About AcxSPC");
        }

        public string GetErrorString(short sErrorCode)
        {
            switch (sErrorCode)
            {
                case ERR_NOT_ARRAY:
                    return "The data is not an array.";
                case ERR_TOO_FEW:
                    return "The data holds fewer values than DataPointNumber.";
                case ERR_START_INDEX:
                    return "The start index is outside the data.";
                case ERR_ARRAY_TOO_SMALL:
                    return "The array has room for fewer than SeparateNumber counts.";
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

        /// <summary>
        /// Finds the largest value from start on when sign is 1, the smallest when it is -1.
        /// </summary>
        private int FindFrom(int start, int sign, ref float value, ref int index)
        {
            if (start < 0 || start >= values.Length)
                return Fail(ERR_START_INDEX);

            index = start;
            for (int i = start + 1; i < values.Length; i++)
            {
                if (sign * values[i] > sign * values[index])
                    index = i;
            }
            value = (float)values[index];
            return 0;
        }

        /// <summary>
        /// Gives the counts of the SeparateNumber equal classes from MinimumRange to MaximumRange. A
        /// class holds its lower boundary, the last one its upper boundary too. Values outside the
        /// range are counted for RangeOverHistogram.
        /// </summary>
        private int[] CountHistogram()
        {
            int[] counts = new int[SeparateNumber];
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
            if (above + below > 0)
            {
                foreach (_DAcxSPCEvents sink in sinks.ToArray())
                    sink.RangeOverHistogram(above, below);
            }
            return counts;
        }
    }
}
