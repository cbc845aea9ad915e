using System;

namespace Lanvono.Dialogs.Common.Attributes
{
    /// <summary>
    /// The range of values a dialog field accepts, and the type its text stands for.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class RangeAttribute : Attribute
    {
        public RangeAttribute(Type type, double minimum, double maximum)
        {
            Type = type;
            Minimum = minimum;
            Maximum = maximum;
        }

        public Type Type { get; private set; }

        public double Minimum { get; private set; }

        public double Maximum { get; private set; }
    }
}
