/*
 * Orders aircraft by ICAO, returning the difference of the two values.
 */
using System.Collections;

namespace briroNex
{
    class AircraftComparator : IComparer
    {
        public virtual int Compare(object? x, object? y)
        {
            return (int)(((Aircraft)x).ICAO - ((Aircraft)y).ICAO);
        }
    }
}
