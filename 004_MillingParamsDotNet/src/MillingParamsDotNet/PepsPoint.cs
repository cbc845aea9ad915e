/*
 * Point object holding X, Y and Z. It describes itself as X, Y and Z followed by their values and
 * can set its name from the same text.
 */
using System;

namespace MillingParamsDotNet
{
    public class PepsPoint : PepsObject
    {
        private double x;
        private double y;
        private double z;

        public PepsPoint()
            : base(PepsObjectType.POINT)
        {
        }

        public double X
        {
            get { return x; }
            set { x = value; }
        }
        public double Y
        {
            get { return y; }
            set { y = value; }
        }
        public double Z
        {
            get { return z; }
            set { z = value; }
        }

        public override string GetDescription()
        {
            String tRes;
            tRes = "X" + X + " Y" + Y + " Z" + Z;
            GC.KeepAlive(this);
            return tRes;
        }

        public virtual void SetName()
        {
            String tRes;
            tRes = "X" + X + " Y" + Y + " Z" + Z;
            name = tRes;
            // This second assignment replaces the first with commas turned into dots, so in a
            // comma-decimal culture X=1.5, Y=0, Z=2 gives "X1.5 Y0 Z2", while GetDescription keeps
            // "X1,5 Y0 Z2".
            name = tRes.Replace(',', '.');
            GC.KeepAlive(this);
            return;
        }
    }
}
