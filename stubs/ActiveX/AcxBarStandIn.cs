// Stand-in for the bar-graph ActiveX control, which needs COM. It draws the bars and raises the
// events of the members that the program calls; the others throw NotSupportedException.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ACXBARLib;

namespace ActiveX
{
    [Guid("70703486-1823-11D3-8894-00A0C97799F6")]
    public class AcxBarStandIn : Control, _DAcxBar, IEventSource
    {
        private const short ERR_NOT_ARRAY = 1;

        private readonly List<_DAcxBarEvents> sinks = new List<_DAcxBarEvents>();

        public AcxBarStandIn()
        {
            BackColor = Color.White;
            ResizeRedraw = true;
        }

        IList IEventSource.Sinks
        {
            get { return sinks; }
        }

        public float DataMaximumRange { get; set; }
        public short BarNumber { get; set; }
        public float ItemMinimumRange { get; set; }
        public float ItemMaximumRange { get; set; }

        /// <summary>
        /// The values of the bars that DisplayData drew last.
        /// </summary>
        public double[] Values { get; private set; } = new double[0];

        /// <summary>
        /// Draws the first BarNumber values. A value above DataMaximumRange is drawn to the top and
        /// raises RangeOver(1, its bar number).
        /// </summary>
        public short DisplayData(object vBarData)
        {
            Array data = vBarData as Array;
            if (data == null)
            {
                foreach (_DAcxBarEvents sink in sinks.ToArray())
                    sink.OnError(ERR_NOT_ARRAY);
                return ERR_NOT_ARRAY;
            }

            Values = new double[BarNumber];
            for (short i = 0; i < BarNumber; i++)
            {
                Values[i] = Convert.ToDouble(data.GetValue(i));
                if (Values[i] > DataMaximumRange)
                {
                    foreach (_DAcxBarEvents sink in sinks.ToArray())
                        sink.RangeOver(1, i);
                }
            }
            Invalidate();
            return 0;
        }

        /// <summary>
        /// The bars stand on the item axis at the bottom, scaled from 0 to DataMaximumRange, with
        /// ItemMinimumRange and ItemMaximumRange written under its two ends.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            int axis = Height - Font.Height;
            float barWidth = (float)Width / Math.Max(Values.Length, 1);

            for (int i = 0; i < Values.Length; i++)
            {
                float height = (float)(Math.Min(Values[i], DataMaximumRange) / DataMaximumRange * axis);
                g.FillRectangle(Brushes.SteelBlue, i * barWidth + 1, axis - height, barWidth - 2, height);
            }
            g.DrawLine(Pens.Black, 0, axis, Width, axis);
            g.DrawString(ItemMinimumRange.ToString(), Font, Brushes.Black, 0, axis);
            string max = ItemMaximumRange.ToString();
            g.DrawString(max, Font, Brushes.Black, Width - g.MeasureString(max, Font).Width, axis);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            foreach (_DAcxBarEvents sink in sinks.ToArray())
                sink.Click();
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            foreach (_DAcxBarEvents sink in sinks.ToArray())
                sink.DblClick();
        }

        /// <summary>
        /// The button (1 left, 2 right, 4 middle) and shift (1 Shift, 2 Ctrl, 4 Alt) codes are the
        /// bits of MouseButtons and Keys shifted down.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            foreach (_DAcxBarEvents sink in sinks.ToArray())
                sink.MouseDown((short)((int)e.Button >> 20), (short)((int)ModifierKeys >> 16), e.X, e.Y);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            foreach (_DAcxBarEvents sink in sinks.ToArray())
                sink.MouseUp((short)((int)e.Button >> 20), (short)((int)ModifierKeys >> 16), e.X, e.Y);
        }

        short _DAcxBar.DisplayAlarmData(object vAlarmData) { throw new NotSupportedException(); }
        string _DAcxBar.GetErrorString(short ErrorCode) { throw new NotSupportedException(); }
        void _DAcxBar.AboutBox() { throw new NotSupportedException(); }
        void _DAcxBar.CopyGraph() { throw new NotSupportedException(); }
        void _DAcxBar.ClearAlarmData() { throw new NotSupportedException(); }
        void _DAcxBar.InitialData() { throw new NotSupportedException(); }
        void _DAcxBar.PrintGraph() { throw new NotSupportedException(); }
        bool _DAcxBar.ShowProperty() { throw new NotSupportedException(); }
        float _DAcxBar.get__Value(short BarNumber) { throw new NotSupportedException(); }
        void _DAcxBar.set__Value(short BarNumber, float p1) { throw new NotSupportedException(); }
        short _DAcxBar.get_AlarmStatus(short BarNumber) { throw new NotSupportedException(); }
        void _DAcxBar.set_AlarmStatus(short BarNumber, short p1) { throw new NotSupportedException(); }
        short _DAcxBar.get_RangeStatus(short BarNumber) { throw new NotSupportedException(); }
        void _DAcxBar.set_RangeStatus(short BarNumber, short p1) { throw new NotSupportedException(); }
    }
}
