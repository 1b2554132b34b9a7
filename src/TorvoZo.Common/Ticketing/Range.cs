using System;

namespace TorvoZo.Common.Ticketing
{
    /// <summary>A closed range of values from LowerBound to UpperBound.</summary>
    [Serializable]
    public class Range<T> where T : IComparable<T>
    {
        public Range()
        {
        }

        public Range(T low, T high)
        {
            LowerBound = low;
            UpperBound = high;
        }

        public T LowerBound { get; set; }
        public T UpperBound { get; set; }
    }
}
