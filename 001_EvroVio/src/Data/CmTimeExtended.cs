/*
 * Extends CodeMeter's CmTime so it can be built from a DateTime, converted back, and ordered by
 * the value GetTime returns.
 */
using CodeMeter;
using System;

namespace EvroVio.Data
{
    public class CmTimeExtended : CodeMeter.CmTime
    {
        public CmTimeExtended() : base()
        {
            this.SetTime(0);
        }
        public CmTimeExtended(uint time) : base(time)
        {
            this.SetTime(time);
        }
        public CmTimeExtended(CodeMeter.CmTime cmTime) : base(cmTime)
        {
            this.SetTime(cmTime.GetTime());
        }
        public CmTimeExtended(DateTime dateTime)
        {
            // The DateTime is turned into UTC before its fields are copied. SecondsSince01_01_2000
            // is then set from those fields, so both forms agree.
            dateTime = dateTime.ToUniversalTime();
            this.Year = (ushort)dateTime.Year;
            this.Month = (ushort)dateTime.Month;
            this.Day = (ushort)dateTime.Day;
            this.Hours = (ushort)dateTime.Hour;
            this.Minutes = (ushort)dateTime.Minute;
            this.Seconds = (ushort)dateTime.Second;
            this.SecondsSince01_01_2000 = this.GetTime();
        }
        /// <summary>
        /// ToDateTime converts from CmTime to DateTime
        /// </summary>
        /// <returns></returns>
        public DateTime ToDateTime()
        {
            return this.GetDateTime();
        }
        public int CompareTo(CmTimeExtended compareTime)
        {
            // A null argument returns -1, so this instance sorts before null rather than throwing.
            if (compareTime == null)
                return -1;
            if (this.GetTime() == compareTime.GetTime())
                return 0;
            if (this.GetTime() < compareTime.GetTime())
                return -1;
            return 1;
        }
    }
}
