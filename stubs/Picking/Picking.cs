// Stand-in for the CAD system's picking API (PickingCSharp.Picking), which lets the user pick a point
// in the drawing. Plain replacement: the "picked" point is read from the appSettings key
// "PickingPoint" of the host's configuration ("x y z", decimal point); unset means nothing was picked.
using System;
using System.Configuration;
using System.Globalization;

namespace PickingCSharp
{
    public static class Picking
    {
        public static bool PickCoordinate(out double x, out double y, out double z)
        {
            x = y = z = 0;
            string point = ConfigurationManager.AppSettings["PickingPoint"];
            if ( string.IsNullOrWhiteSpace(point) )
            {
                return false;
            }
            string[] parts = point.Split(new[] { ' ', ';' }, StringSplitOptions.RemoveEmptyEntries);
            x = double.Parse(parts[0], CultureInfo.InvariantCulture);
            y = double.Parse(parts[1], CultureInfo.InvariantCulture);
            z = double.Parse(parts[2], CultureInfo.InvariantCulture);
            return true;
        }
    }
}
